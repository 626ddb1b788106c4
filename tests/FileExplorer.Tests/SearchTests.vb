''' <summary>Searching a drive and moving what was found into a catalog.</summary>
<TestFixture> Public Class SearchTests
    Inherits ProgramTest

    ''' <summary>Runs MenuItem3 with the drive dialog set to the drive listed as entry, and waits for the worker.</summary>
    Private Function Search(ByVal entry As String, Optional ByVal button As String = "Search") As List(Of String)
        ' StartSearch returns after the modal drive dialog closes, but the worker may still be
        ' listing files, so the wait follows.
        Dim seen = StartSearch(entry, button)
        WaitForSearch()
        Return seen
    End Function

    Private Function StartSearch(ByVal entry As String, Optional ByVal button As String = "Search") As List(Of String)
        ' The fill sets the drive list only on the SearchForm; any other modal window, such as a
        ' message box, is just answered with button.
        Return Answering(button, Sub() Main.MenuItem3.PerformClick(), Sub(dialog)
                                                                          Dim drives = TryCast(dialog, SearchForm)
                                                                          If drives IsNot Nothing Then drives.ComboBox1.SelectedItem = entry
                                                                      End Sub)
    End Function

    ''' <summary>Lets the program run until the worker thread has ended: it lists what it finds through the message loop.</summary>
    Private Sub WaitForSearch()
        ' Up to 2000 joins of 10 ms each, about 20 seconds; after each miss the message loop is
        ' pumped so results posted by the worker get handled.
        For i = 1 To 2000
            ' Nothing means no search was started, as after Cancel in the drive dialog.
            If Main.DirectorysearchdriveThread Is Nothing OrElse Main.DirectorysearchdriveThread.Join(10) Then Exit For
            Application.DoEvents()
        Next
        ' One more pump handles what the worker posted just before it ended.
        Application.DoEvents()
    End Sub

    Private Function Found() As String()
        Return Main.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(t) t).ToArray()
    End Function

    ''' <summary>Files in folders nested below D:\Music, e.g. Music\A3\B7\t2.mp3, made small.</summary>
    Private Function ManyMp3(ByVal folders As Integer, ByVal perFolder As Integer) As String()
        Dim names As New List(Of String)
        For folder = 1 To folders
            For track = 1 To perFolder
                Dim name = "t" & folder & "-" & track & ".mp3"
                ' Since & binds looser than Mod, folder 13 goes under Music\A3\B13; audio 5 makes
                ' a 5-byte file with no tag, since no title is given.
                MakeMp3(OnDrive("D", "Music", "A" & folder Mod 10, "B" & folder, name), audio:=5)
                names.Add(name)
            Next
        Next
        Return names.ToArray()
    End Function

    <Test> Public Sub SearchListsEveryMp3OnTheDriveAndMarksCataloguedOnesRed()
        ' 100 folders of 3 files, plus x.mp3 and y.mp3, make the 302 in the label below.
        Dim many = ManyMp3(100, 3)
        MakeMp3(OnDrive("D", "x.mp3"), "X")
        MakeMp3(OnDrive("D", "Music", "Live", "y.mp3"), "Y")
        MakeMp3(OnDrive("C", "MP3 Catalogs", "Rock", "a.mp3"), "A")
        Start()
        Search("Local Disk D:\")
        Assert.AreEqual(many.Concat({"x.mp3", "y.mp3"}).OrderBy(Function(t) t).ToArray(), Found())
        Dim y = Main.ListView1.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "y.mp3")
        Assert.AreEqual(OnDrive("D", "Music", "Live", "y.mp3"), y.SubItems(2).Text.Replace("D:\", "D"))
        Assert.AreEqual("Found 302 files", Main.Label1.Text)
        Assert.AreEqual("Search Results for D:\", Main.GroupBox1.Text)
        Assert.IsFalse(Main.Button3.Visible)
        ' y.mp3 is in no catalog, so it stays black; a.mp3 on C is catalogued and shows red.
        Assert.AreEqual(Drawing.Color.Black, y.ForeColor)

        Search("Local Disk C:\")
        Assert.AreEqual({"a.mp3"}, Found())
        Assert.AreEqual(Drawing.Color.Red, Main.ListView1.Items(0).ForeColor)
    End Sub

    <Test> Public Sub CancelInTheDriveDialogSearchesNothingAndALaterSearchStillListsTheRoot()
        MakeMp3(OnDrive("D", "x.mp3"), "X")
        Start()
        ' Cancel leaves the worker thread Nothing and the list empty.
        Search("Local Disk D:\", "Cancel")
        Assert.IsNull(Main.DirectorysearchdriveThread)
        Assert.AreEqual(0, Main.ListView1.Items.Count)
        ' A later search of the same drive must still find x.mp3 at the drive's root.
        Search("Local Disk D:\")
        Assert.AreEqual({"x.mp3"}, Found())
    End Sub

    <Test> Public Sub StopEndsTheSearchAndKeepsWhatWasFound()
        ' 3000 files, so the search is still running when the first results arrive.
        ManyMp3(300, 10)
        Start()
        ' Stop is clicked from the message loop that the worker's results come through, as a person's click is.
        Dim clicker As New Timer With {.Interval = 20}
        ' The timer waits for a first result, stops itself so that Stop is clicked only once, then
        ' clicks Button3.
        AddHandler clicker.Tick, Sub()
                                     If Main.ListView1.Items.Count = 0 Then Exit Sub
                                     clicker.Stop()
                                     Main.Button3.PerformClick()
                                 End Sub
        clicker.Start()
        StartSearch("Local Disk D:\")
        WaitForSearch()
        Assert.IsFalse(Main.DirectorysearchdriveThread.IsAlive)
        Dim kept = Main.ListView1.Items.Count
        ' At least one result, but fewer than all 3000, shows the search was cut short.
        Assert.That(kept, [Is].InRange(1, 2999))
        Assert.IsFalse(Main.Button3.Visible)
        ' A further pump shows that no late results are added after the stop.
        Application.DoEvents()
        Assert.AreEqual(kept, Main.ListView1.Items.Count)
    End Sub

    <Test> Public Sub DroppingResultsOnACatalogMovesThemButNotOntoAFile()
        MakeMp3(OnDrive("D", "Music", "x.mp3"), "X")
        MakeMp3(OnDrive("C", "MP3 Catalogs", "Rock", "a.mp3"), "A")
        Start()
        Search("Local Disk D:\")
        Main.ListView1.Items(0).Selected = True
        Dim source = Main.ListView1.Items(0).SubItems(2).Text
        ' Expanding the tree makes the a.mp3 node under Rock visible, so its bounds are a real
        ' drop point.
        Main.TreeView1.ExpandAll()
        Dim seen = Answering("OK", Sub() Run("TreeView1_DragDrop", Main.TreeView1, DropAt(Main.TreeView1, NodeOf("a.mp3").Bounds, source)))
        StringAssert.Contains("You must drag files to a folder", seen.Single())
        ' A file-drop-format drop leaves x.mp3 on D; the text path of the selected result, dropped
        ' below, moves it.
        Run("TreeView1_DragDrop", Main.TreeView1, DropAt(Main.TreeView1, NodeOf("Rock").Bounds, {OnDrive("D", "Music", "x.mp3")}, DataFormats.FileDrop))
        Assert.IsTrue(IO.File.Exists(OnDrive("D", "Music", "x.mp3")))
        Run("TreeView1_DragDrop", Main.TreeView1, DropAt(Main.TreeView1, NodeOf("Rock").Bounds, source))
        Assert.IsTrue(IO.File.Exists(OnDrive("C", "MP3 Catalogs", "Rock", "x.mp3")))
        Assert.IsFalse(IO.File.Exists(OnDrive("D", "Music", "x.mp3")))
        ' The moved file appears in the tree under Rock and leaves the results list.
        Assert.AreEqual("Rock", NodeOf("x.mp3").Parent.Text)
        Assert.AreEqual(0, Main.ListView1.Items.Count)

        MakeMp3(OnDrive("D", "Music", "a.mp3"), "Other")
        ' D now holds only a.mp3, whose name clashes with Rock's a.mp3.
        Search("Local Disk D:\")
        Main.ListView1.Items(0).Selected = True
        source = Main.ListView1.Items(0).SubItems(2).Text
        ' This drop runs without Answering, so a drop on empty tree space must open no window.
        Run("TreeView1_DragDrop", Main.TreeView1, DropAt(Main.TreeView1, New Drawing.Rectangle(0, Main.TreeView1.ClientSize.Height - 20, 10, 10), source))
        seen = Answering("OK", Sub() Run("TreeView1_DragDrop", Main.TreeView1, DropAt(Main.TreeView1, NodeOf("Rock").Bounds, source)))
        StringAssert.Contains("already exists", seen.Single())
        ' The title byte 125 from the end still reads A, so Rock's file was not overwritten, and
        ' the result stays listed.
        Assert.AreEqual("A", TagField(OnDrive("C", "MP3 Catalogs", "Rock", "a.mp3"), 125, 1))
        Assert.IsTrue(IO.File.Exists(OnDrive("D", "Music", "a.mp3")))
        Assert.AreEqual(1, Main.ListView1.Items.Count)
    End Sub

    <Test> Public Sub FromTheCdRomDriveResultsAreCopied()
        ' WINCDROM names D as the CD drive for this test, and Finally clears it so that it does
        ' not carry into other tests.
        Environment.SetEnvironmentVariable("WINCDROM", "D")
        Try
            MakeMp3(OnDrive("D", "Music", "x.mp3"), "X")
            Directory.CreateDirectory(OnDrive("C", "MP3 Catalogs", "Rock"))
            Start()
            Search("CDROM Drive D:\")
            Main.ListView1.Items(0).Selected = True
            Run("TreeView1_DragDrop", Main.TreeView1, DropAt(Main.TreeView1, NodeOf("Rock").Bounds, Main.ListView1.Items(0).SubItems(2).Text))
            Assert.IsTrue(IO.File.Exists(OnDrive("C", "MP3 Catalogs", "Rock", "x.mp3")))
            ' From the CD drive the result is copied, so both the source and the catalog copy
            ' remain.
            Assert.IsTrue(IO.File.Exists(OnDrive("D", "Music", "x.mp3")))
        Finally
            Environment.SetEnvironmentVariable("WINCDROM", Nothing)
        End Try
    End Sub

    <Test> Public Sub DeleteSendsSelectedResultsToTheRecycleBin()
        MakeMp3(OnDrive("D", "Music", "x.mp3"), "X")
        MakeMp3(OnDrive("D", "Music", "y.mp3"), "Y")
        Start()
        Search("Local Disk D:\")
        Main.ListView1.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "x.mp3").Selected = True
        Answering("OK", Sub() Main.MenuItem13.PerformClick())
        Assert.AreEqual({"y.mp3"}, Found())
        Assert.IsTrue(IO.File.Exists(Path.Combine(Root, "RECYCLER", "x.mp3")))
        Assert.IsFalse(IO.File.Exists(OnDrive("D", "Music", "x.mp3")))
    End Sub
End Class
