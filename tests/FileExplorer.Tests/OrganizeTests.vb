''' <summary>Reorganize mode, the album art view and the tag editor on catalogued files.</summary>
<TestFixture> Public Class OrganizeTests
    Inherits ProgramTest

    ''' <summary>Types a file name into Mono's open file dialog, its topmost plain combo box.</summary>
    Private Shared Sub SetFileName(ByVal dialog As Control, ByVal name As String)
        ' Collects every control whose type is exactly ComboBox, at any depth; the type comparison
        ' skips subclasses.
        Dim boxes As New List(Of ComboBox)
        ' The lambda calls itself through the variable gather, which is assigned before the first
        ' call below, so the search reaches controls nested in panels.
        Dim gather As Action(Of Control) = Sub(parent)
                                              For Each c As Control In parent.Controls
                                                  If c.GetType() Is GetType(ComboBox) Then boxes.Add(DirectCast(c, ComboBox))
                                                  gather(c)
                                              Next
                                          End Sub
        gather(dialog)
        ' Of all the plain combo boxes, the one with the smallest Top gets the name; when none is
        ' found, the dialog is left as it is.
        If boxes.Count > 0 Then boxes.OrderBy(Function(b) b.Top).First().Text = name
    End Sub

    Private Function Listed() As String()
        ' Names are sorted so that tests can compare against a fixed array whatever order the list
        ' holds them in.
        Return Main.ListView2.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(t) t).ToArray()
    End Function

    ''' <summary>Rock holds a.mp3 and b.mp3, Jazz is empty; the window is in reorganize mode showing Rock.</summary>
    Private Sub Organize()
        ' a.mp3 holds 32000 bytes of frame header and silence, which at 128 kbit/s (16000 bytes a
        ' second) is two seconds, read back as 0:02; its album Record and year 1999 show up later
        ' in the media panel.
        MakeMp3(OnDrive("C", "MP3 Catalogs", "Rock", "a.mp3"), "A", "Band", "Record", "1999", "", 17, 32000)
        MakeMp3(OnDrive("C", "MP3 Catalogs", "Rock", "b.mp3"), "B", "Band")
        Directory.CreateDirectory(OnDrive("C", "MP3 Catalogs", "Jazz"))
        Start()
        Main.MenuItem7.PerformClick()
        Main.TreeView1.SelectedNode = NodeOf("Rock")
        ' The listing takes the path in drive-letter form, so the temp root and its slash are
        ' rewritten to C:\, while the rest keeps its slashes.
        Main.directorysearchorganize(OnDrive("C", "MP3 Catalogs", "Rock").Replace(Root & "/C/", "C:\"))
    End Sub

    ''' <summary>As Organize, then an albumart.bmp in catalog and the album view shown.</summary>
    Private Sub AlbumViewWithArtIn(ByVal catalog As String)
        Organize()
        Using picture As New Drawing.Bitmap(8, 8)
            ' The art is saved in the catalog's folder before MenuItem32 opens the album view.
            picture.Save(OnDrive("C", "MP3 Catalogs", catalog, "albumart.bmp"), Drawing.Imaging.ImageFormat.Bmp)
        End Using
        Main.MenuItem32.PerformClick()
    End Sub

    <Test> Public Sub ReorganizeModeListsACatalogWithBitrateDurationAndArtistAndGoesBack()
        Organize()
        Assert.AreEqual("Reorganize Mode", Main.StatusBarPanel1.Text)
        Assert.IsTrue(Main.ListView2.Visible And Not Main.ListView1.Visible)
        Dim a = Main.ListView2.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "a.mp3")
        ' Columns 1 to 3 hold bitrate, duration and artist, and the artist keeps the ID3v1 padding
        ' to 30 characters.
        Assert.AreEqual({"128", "0:02", "Band".PadRight(30)}, {a.SubItems(1).Text, a.SubItems(2).Text, a.SubItems(3).Text})
        a.Selected = True
        ' Selecting an item sets the list's tool tip from the tag, with the title first and the
        ' artist on the next line.
        StringAssert.StartsWith("Title: A" & vbNewLine & "Artist: Band", Main.ToolTip1.GetToolTip(Main.ListView2))
        Main.MenuItem7.PerformClick()
        Assert.AreEqual("Catalog Mode", Main.StatusBarPanel1.Text)
        Assert.IsTrue(Main.ListView1.Visible And Not Main.ListView2.Visible)
    End Sub

    <Test> Public Sub DraggingListedFilesOrDroppedFilesOntoACatalogMovesThem()
        Organize()
        Main.ListView2.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "a.mp3").Selected = True
        ' With copyexplorerfile False the drop moves the file, so a.mp3 leaves Rock's listing.
        Field("copyexplorerfile") = False
        ' The fifth column holds the file's path, which is dropped as text onto the middle of the
        ' Jazz node.
        Run("TreeView1_DragDrop", Main.TreeView1, DropAt(Main.TreeView1, NodeOf("Jazz").Bounds, Main.ListView2.SelectedItems(0).SubItems(4).Text))
        Assert.IsTrue(IO.File.Exists(OnDrive("C", "MP3 Catalogs", "Jazz", "a.mp3")))
        Assert.AreEqual({"b.mp3"}, Listed())

        Dim outside = MakeMp3(OnDrive("D", "c.mp3"), "C")
        Field("copyexplorerfile") = True
        Run("TreeView1_DragDrop", Main.TreeView1, DropAt(Main.TreeView1, NodeOf("Jazz").Bounds, {outside}, DataFormats.FileDrop))
        Assert.IsTrue(IO.File.Exists(OnDrive("C", "MP3 Catalogs", "Jazz", "c.mp3")))
        ' The listing now shows Jazz, the catalog dropped onto, with the moved a.mp3 and the new
        ' c.mp3.
        Assert.AreEqual({"a.mp3", "c.mp3"}, Listed())

        ' A rectangle near the bottom of the tree, below the few catalog nodes, so a drop there
        ' hits no node.
        Dim blank As New Drawing.Rectangle(0, Main.TreeView1.ClientSize.Height - 20, 10, 10)
        Dim same = MakeMp3(OnDrive("D", "a.mp3"), "Other"), fresh = MakeMp3(OnDrive("D", "d.mp3"), "D")
        ' This drop runs outside Answering, so a modal window here would hang the test; a drop on
        ' empty tree space must act without asking.
        Run("TreeView1_DragDrop", Main.TreeView1, DropAt(Main.TreeView1, blank, {fresh}, DataFormats.FileDrop))
        ' Of the two files dropped, only a.mp3 clashes with Jazz's copy: one message is shown for
        ' it, it stays on D, and d.mp3 is still copied in.
        Dim seen = Answering("OK", Sub() Run("TreeView1_DragDrop", Main.TreeView1, DropAt(Main.TreeView1, NodeOf("Jazz").Bounds, {same, fresh}, DataFormats.FileDrop)))
        StringAssert.Contains("a.mp3 already exists", seen.Single())
        Assert.IsTrue(IO.File.Exists(same))
        Assert.IsTrue(IO.File.Exists(OnDrive("C", "MP3 Catalogs", "Jazz", "d.mp3")))

        ' A new a.mp3 in Rock whose title starts with O, so that the two same-named files can be
        ' told apart by their first title byte.
        MakeMp3(OnDrive("C", "MP3 Catalogs", "Rock", "a.mp3"), "Old")
        Main.ListView2.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "a.mp3").Selected = True
        Dim jazzA = Main.ListView2.SelectedItems(0).SubItems(4).Text
        Field("copyexplorerfile") = False
        ' The file-format drop and the blank-space drop both run without Answering, so neither may
        ' open a window.
        Run("TreeView1_DragDrop", Main.TreeView1, DropAt(Main.TreeView1, NodeOf("Rock").Bounds, {jazzA}, DataFormats.FileDrop))
        Run("TreeView1_DragDrop", Main.TreeView1, DropAt(Main.TreeView1, blank, jazzA))
        seen = Answering("OK", Sub() Run("TreeView1_DragDrop", Main.TreeView1, DropAt(Main.TreeView1, NodeOf("Rock").Bounds, jazzA)))
        StringAssert.Contains("already exists", seen.Single())
        ' Offset 125 from the end is the first title byte, because the 128-byte tag starts with
        ' TAG and then the 30-byte title; each file keeps its own title, so nothing was
        ' overwritten.
        Assert.AreEqual("A", TagField(OnDrive("C", "MP3 Catalogs", "Jazz", "a.mp3"), 125, 1))
        Assert.AreEqual("O", TagField(OnDrive("C", "MP3 Catalogs", "Rock", "a.mp3"), 125, 1))
    End Sub

    <Test> Public Sub DeleteSendsSelectedCatalogFilesToTheRecycleBin()
        Organize()
        For Each item As ListViewItem In Main.ListView2.Items
            item.Selected = True
        Next
        Answering("OK", Sub() Main.MenuItem31.PerformClick())
        Assert.AreEqual(0, Main.ListView2.Items.Count)
        ' The recycle bin is a RECYCLER folder under the temp root, and it gets both files under
        ' their own names.
        Assert.AreEqual({"a.mp3", "b.mp3"}, Directory.GetFiles(Path.Combine(Root, "RECYCLER")).Select(AddressOf Path.GetFileName).OrderBy(Function(t) t).ToArray())
    End Sub

    <Test> Public Sub TagEditorOpensOverTheListAndBatchWritesCatalogFiles()
        Organize()
        Dim height = Main.ListView2.Height
        ' MenuItem24 opens the tag panel, and the list shrinks by exactly the panel's height.
        Main.MenuItem24.PerformClick()
        Assert.IsTrue(Main.TagPanel.Visible)
        Assert.AreEqual(height - Main.TagPanel.Height, Main.ListView2.Height)
        For Each item As ListViewItem In Main.ListView2.Items
            item.Selected = True
        Next
        Main.TextAlbum.Text = "Together"
        ' AlbumBox marks the album field for writing, and Button1 then writes it to each selected
        ' file.
        Main.AlbumBox.Checked = True
        Main.Button1.PerformClick()
        For Each name In {"a.mp3", "b.mp3"}
            ' The album sits 65 bytes from the end: 128 minus the 3 bytes of TAG, the 30-byte
            ' title and the 30-byte artist.
            Assert.AreEqual("Together".PadRight(30), TagField(OnDrive("C", "MP3 Catalogs", "Rock", name), 65, 30))
        Next
        Main.Button2.PerformClick()
        Assert.IsFalse(Main.TagPanel.Visible)
        Assert.AreEqual(height, Main.ListView2.Height)
    End Sub

    <Test> Public Sub AlbumViewShowsEachCatalogWithItsArtAndAddsOrDeletesArt()
        Organize()
        Dim art = OnDrive("D", "cover.jpg")
        Using picture As New Drawing.Bitmap(8, 8)
            picture.Save(art, Drawing.Imaging.ImageFormat.Jpeg)
        End Using
        ' Only Rock gets art; the copy on D is kept for the add step below.
        IO.File.Copy(art, OnDrive("C", "MP3 Catalogs", "Rock", "albumart.jpg"))
        Main.MenuItem32.PerformClick()
        Assert.IsTrue(Main.ListView3.Visible And Not Main.TreeView1.Visible)
        Assert.AreEqual({"Jazz", "Rock"}, Main.ListView3.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(t) t).ToArray())
        Dim rock = Main.ListView3.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "Rock")
        ' Rock shows the first and only image in ImageList3, since Jazz has no art.
        Assert.AreEqual(0, rock.ImageIndex)
        Assert.AreEqual(1, Main.ImageList3.Images.Count)

        Dim jazz = Main.ListView3.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "Jazz")
        jazz.Selected = True
        ' The open dialog starts on D, and fill types the full path of cover.jpg into its file
        ' name box before Open is pressed.
        Main.OpenFileDialog1.InitialDirectory = OnDrive("D")
        Answering("Open", Sub() Main.MenuItem33.PerformClick(), Sub(dialog) SetFileName(dialog, art))
        Assert.IsTrue(IO.File.Exists(OnDrive("C", "MP3 Catalogs", "Jazz", "albumart.jpg")))
        Main.ListView3.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "Jazz").Selected = True
        ' Jazz now has albumart.jpg, so a second add is refused with a message.
        Dim seen = Answering("OK", Sub() Main.MenuItem33.PerformClick())
        StringAssert.Contains("Album art already exists", seen.Single())

        Main.ListView3.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "Rock").Selected = True
        Answering("OK", Sub() Main.MenuItem34.PerformClick())
        Assert.IsFalse(IO.File.Exists(OnDrive("C", "MP3 Catalogs", "Rock", "albumart.jpg")))
        Assert.IsTrue(IO.File.Exists(Path.Combine(Root, "RECYCLER", "albumart.jpg")))

        ' A second click leaves the album view, so Jazz's art is then deleted through the tree's
        ' selected node.
        Main.MenuItem32.PerformClick()
        Main.TreeView1.SelectedNode = NodeOf("Jazz")
        seen = Answering("OK", Sub() Main.MenuItem34.PerformClick())
        StringAssert.Contains("Album Art removed", seen.Single())
        Assert.IsFalse(IO.File.Exists(OnDrive("C", "MP3 Catalogs", "Jazz", "albumart.jpg")))
    End Sub

    <Test> Public Sub ClosingTheTagPanelOverAnAlbumWithArtButNoTracksShowsTheArt()
        AlbumViewWithArtIn("Jazz")
        Main.ListView3.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "Jazz").Selected = True
        ' Jazz is listed in reorganize form; it holds the art and no tracks.
        Main.directorysearchorganize(OnDrive("C", "MP3 Catalogs", "Jazz").Replace(Root & "/C/", "C:\"))
        Dim height = Main.ListView2.Height
        Main.MenuItem24.PerformClick()
        ' Two clicks open and then close the tag panel, and closing it over this album brings up
        ' Panel2, which takes its height from the list.
        Main.MenuItem24.PerformClick()
        Assert.IsTrue(Main.Panel2.Visible)
        Assert.AreEqual(height - Main.Panel2.Height, Main.ListView2.Height)
        Assert.AreEqual("", Main.mediapanelalbum.Text)
    End Sub

    <Test> Public Sub ClickingAnAlbumShowsItsArtAndFirstTrackAndTakesDroppedFiles()
        AlbumViewWithArtIn("Rock")
        Dim rock = Main.ListView3.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "Rock")
        Dim where = rock.Bounds
        ' One left click at the centre of Rock's item, passed to the down and up handlers in the
        ' order the control would send them.
        Dim click As New MouseEventArgs(MouseButtons.Left, 1, where.X + where.Width \ 2, where.Y + where.Height \ 2, 0)
        Handler("ListView3_MouseDown", click)
        Handler("ListView3_MouseUp", click)
        Assert.IsTrue(Main.Panel2.Visible)
        Assert.IsNotNull(Main.PictureBox1.Image)
        ' The labels come from the tag of a.mp3, Rock's first track as made in Organize.
        Assert.AreEqual({"Record", "Band", "1999"}, {Main.mediapanelalbum.Text, Main.mediapanelartist.Text, Main.mediapanelyear.Text})

        Main.ListView2.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "a.mp3").Selected = True
        Dim jazz = Main.ListView3.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "Jazz")
        ' A listed file's path dropped as text on Jazz's item moves it, leaving only b.mp3 in
        ' Rock's list.
        Handler("ListView3_DragDrop", DropAt(Main.ListView3, jazz.Bounds, Main.ListView2.SelectedItems(0).SubItems(4).Text))
        Assert.IsTrue(IO.File.Exists(OnDrive("C", "MP3 Catalogs", "Jazz", "a.mp3")))
        Assert.AreEqual({"b.mp3"}, Listed())

        MakeMp3(OnDrive("D", "Music", "e.mp3"), "E")
        ' A drop in file-drop format on the album item leaves e.mp3 where it was; the same file
        ' given as a text path below lands in Jazz.
        Handler("ListView3_DragDrop", DropAt(Main.ListView3, jazz.Bounds, {OnDrive("D", "Music", "e.mp3")}, DataFormats.FileDrop))
        Assert.IsTrue(IO.File.Exists(OnDrive("D", "Music", "e.mp3")))
        Handler("ListView3_DragDrop", DropAt(Main.ListView3, jazz.Bounds, New DirectoryInfo("D:\Music").GetFiles()(0).FullName))
        Assert.IsTrue(IO.File.Exists(OnDrive("C", "MP3 Catalogs", "Jazz", "e.mp3")))
        Assert.AreEqual({"b.mp3"}, Listed())

        ' A b.mp3 already in Jazz makes the drop of Rock's b.mp3 clash, so it is refused with a
        ' message and Rock keeps its file.
        MakeMp3(OnDrive("C", "MP3 Catalogs", "Jazz", "b.mp3"), "Other")
        Main.ListView2.Items(0).Selected = True
        Dim seen = Answering("OK", Sub() Handler("ListView3_DragDrop", DropAt(Main.ListView3, jazz.Bounds, Main.ListView2.SelectedItems(0).SubItems(4).Text)))
        StringAssert.Contains("already exists", seen.Single())
        Assert.IsTrue(IO.File.Exists(OnDrive("C", "MP3 Catalogs", "Rock", "b.mp3")))
        Assert.AreEqual({"b.mp3"}, Listed())
    End Sub
End Class
