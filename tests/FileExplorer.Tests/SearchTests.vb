''' <summary>Searching a drive and moving what was found into a catalog.</summary>
<TestFixture> Public Class SearchTests
    Inherits ProgramTest

    ''' <summary>Runs MenuItem3 with the drive dialog set to the drive listed as entry, and waits for the worker.</summary>
    Private Function Search(ByVal entry As String, Optional ByVal button As String = "Search") As List(Of String)
        Dim seen = Answering(button, Sub() Main.MenuItem3.PerformClick(), Sub(dialog)
                                                                             Dim drives = TryCast(dialog, SearchForm)
                                                                             If drives IsNot Nothing Then drives.ComboBox1.SelectedItem = entry
                                                                         End Sub)
        If Main.DirectorysearchdriveThread IsNot Nothing Then Main.DirectorysearchdriveThread.Join(20000)
        Application.DoEvents()
        Return seen
    End Function

    Private Function Found() As String()
        Return Main.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(t) t).ToArray()
    End Function

    <Test> Public Sub SearchListsEveryMp3OnTheDriveAndMarksCataloguedOnesRed()
        MakeMp3(OnDrive("D", "Music", "x.mp3"), "X")
        MakeMp3(OnDrive("D", "Music", "Live", "y.mp3"), "Y")
        MakeMp3(OnDrive("C", "MP3 Catalogs", "Rock", "a.mp3"), "A")
        Start()
        Search("Local Disk D:\")
        Assert.AreEqual({"x.mp3", "y.mp3"}, Found())
        Dim y = Main.ListView1.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "y.mp3")
        Assert.AreEqual(OnDrive("D", "Music", "Live", "y.mp3"), y.SubItems(2).Text.Replace("D:\", "D"))
        Assert.AreEqual("Found 2 files", Main.Label1.Text)
        Assert.AreEqual(Drawing.Color.Black, y.ForeColor)

        Search("Local Disk C:\")
        Assert.AreEqual({"a.mp3"}, Found())
        Assert.AreEqual(Drawing.Color.Red, Main.ListView1.Items(0).ForeColor)
    End Sub

    <Test> Public Sub CancelInTheDriveDialogSearchesNothing()
        MakeMp3(OnDrive("D", "Music", "x.mp3"), "X")
        Start()
        Search("Local Disk D:\", "Cancel")
        Assert.IsNull(Main.DirectorysearchdriveThread)
        Assert.AreEqual(0, Main.ListView1.Items.Count)
    End Sub

    <Test> Public Sub DroppingResultsOnACatalogMovesThemButNotOntoAFile()
        MakeMp3(OnDrive("D", "Music", "x.mp3"), "X")
        MakeMp3(OnDrive("C", "MP3 Catalogs", "Rock", "a.mp3"), "A")
        Start()
        Search("Local Disk D:\")
        Main.ListView1.Items(0).Selected = True
        Dim source = Main.ListView1.Items(0).SubItems(2).Text
        Main.TreeView1.ExpandAll()
        Dim seen = Answering("OK", Sub() Run("TreeView1_DragDrop", Main.TreeView1, DropAt(Main.TreeView1, NodeOf("a.mp3").Bounds, source)))
        StringAssert.Contains("You must drag files to a folder", seen.Single())
        Run("TreeView1_DragDrop", Main.TreeView1, DropAt(Main.TreeView1, NodeOf("Rock").Bounds, source))
        Assert.IsTrue(IO.File.Exists(OnDrive("C", "MP3 Catalogs", "Rock", "x.mp3")))
        Assert.IsFalse(IO.File.Exists(OnDrive("D", "Music", "x.mp3")))
        Assert.AreEqual("Rock", NodeOf("x.mp3").Parent.Text)
        Assert.AreEqual(0, Main.ListView1.Items.Count)
    End Sub

    <Test> Public Sub FromTheCdRomDriveResultsAreCopied()
        Environment.SetEnvironmentVariable("WINCDROM", "D")
        Try
            MakeMp3(OnDrive("D", "Music", "x.mp3"), "X")
            Directory.CreateDirectory(OnDrive("C", "MP3 Catalogs", "Rock"))
            Start()
            Search("CDROM Drive D:\")
            Main.ListView1.Items(0).Selected = True
            Run("TreeView1_DragDrop", Main.TreeView1, DropAt(Main.TreeView1, NodeOf("Rock").Bounds, Main.ListView1.Items(0).SubItems(2).Text))
            Assert.IsTrue(IO.File.Exists(OnDrive("C", "MP3 Catalogs", "Rock", "x.mp3")))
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
