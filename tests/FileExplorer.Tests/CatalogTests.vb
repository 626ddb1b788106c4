''' <summary>The catalog jobs on drive C: through the preloaded stand-in.</summary>
<TestFixture> Public Class CatalogTests
    Inherits ProgramTest

    Private Function Catalogs(ParamArray names() As String) As String
        For Each name In names
            Directory.CreateDirectory(OnDrive("C", "MP3 Catalogs", name))
        Next
        Return OnDrive("C", "MP3 Catalogs")
    End Function

    ''' <summary>
    ''' Sorts the child labels so the assertions do not depend on the order the tree adds nodes in.
    ''' </summary>
    Private Function Children(ByVal node As TreeNode) As String()
        Return node.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).OrderBy(Function(t) t).ToArray()
    End Function

    <Test> Public Sub StartShowsTheCatalogsWithTheirFilesAndStartsAgain()
        Catalogs("Jazz")
        MakeMp3(OnDrive("C", "MP3 Catalogs", "Rock", "a.mp3"), "A")
        ' Starting twice, with Main disposed after each round, checks that a second start builds
        ' the same tree from disk again instead of failing or adding to the first one.
        For Each time In {1, 2}
            Start()
            Assert.AreEqual("MP3 Catalogs", Main.TreeView1.Nodes(0).Text)
            Assert.AreEqual({"Jazz", "Rock"}, Children(Main.TreeView1.Nodes(0)))
            Assert.AreEqual(3, NodeOf("a.mp3").ImageIndex)
            Assert.AreEqual("Catalog Mode", Main.StatusBarPanel1.Text)
            Main.Dispose()
        Next
        Main = Nothing
    End Sub

    <Test> Public Sub NewCatalogMakesTheFolderAndRefusesEmptyAndDuplicateNames()
        Start()
        Dim name = "Pop"
        ' The lambda captures the variable name rather than its value, so changing name later
        ' changes what any later catalognameform receives.
        Dim fill = Sub(dialog As Form)
                       If TypeOf dialog Is catalognameform Then DirectCast(dialog, catalognameform).TextBox1.Text = name
                   End Sub
        Answering("OK", Sub() Main.MenuItem2.PerformClick(), fill)
        Assert.IsTrue(Directory.Exists(OnDrive("C", "MP3 Catalogs", "Pop")))
        Assert.AreEqual({"Pop"}, Children(Main.TreeView1.Nodes(0)))

        ' The selection is reset to the top node before each attempt, so every try starts from the
        ' same selection as the first.
        Main.TreeView1.SelectedNode = Main.TreeView1.TopNode
        ' Answering Cancel must create nothing, so the folder count stays at the single "Pop".
        Answering("Cancel", Sub() Main.MenuItem2.PerformClick(), fill)
        Assert.AreEqual(1, Directory.GetDirectories(OnDrive("C", "MP3 Catalogs")).Length)

        Main.TreeView1.SelectedNode = Main.TreeView1.TopNode
        ' The first dialog gets "Pop", which already exists, and then name becomes "", so any
        ' dialog shown after it gets an empty name. Only "Catalog exists!" is expected, and the
        ' folder count stays at 1.
        Dim seen = Answering("OK", Sub() Main.MenuItem2.PerformClick(), Sub(dialog)
                                                                           fill(dialog)
                                                                           name = ""
                                                                       End Sub)
        Assert.IsTrue(seen.Any(Function(s) s.Contains("Catalog exists!")))
        Assert.AreEqual(1, Directory.GetDirectories(OnDrive("C", "MP3 Catalogs")).Length)
    End Sub

    ''' <summary>MenuItem22 starts the edit, which ends with the new label as the tree view would end it.</summary>
    Private Function Rename(ByVal node As String, ByVal label As String) As List(Of String)
        ' Mimics a user edit. The node is selected and MenuItem22 starts editing, then
        ' TreeView1_AfterLabelEdit gets the new label. The node takes that label only if the
        ' handler did not set CancelEdit. A label of Nothing is how WinForms reports an edit that
        ' ended unchanged.
        Return Answering("OK", Sub()
                                   Dim target = NodeOf(node)
                                   Main.TreeView1.SelectedNode = target
                                   Main.MenuItem22.PerformClick()
                                   Dim e As New NodeLabelEditEventArgs(target, label)
                                   Handler("TreeView1_AfterLabelEdit", e)
                                   If Not e.CancelEdit Then target.Text = label
                                   target.EndEdit(True)
                                   Application.DoEvents()
                               End Sub)
    End Function

    <Test> Public Sub RenameRenamesCatalogsAndFilesButWantsTheMp3Extension()
        MakeMp3(OnDrive("C", "MP3 Catalogs", "Rock", "a.mp3"), "A")
        Start()
        Rename("Rock", "Metal")
        Assert.IsTrue(IO.File.Exists(OnDrive("C", "MP3 Catalogs", "Metal", "a.mp3")))
        ' "b" has no .mp3 extension, so the rename is refused with a message. The next call with
        ' "b.mp3" succeeds, leaving b.mp3 as the only file in Metal.
        Dim seen = Rename("a.mp3", "b")
        Assert.IsTrue(seen.Any(Function(s) s.Contains("You must include the file extension .mp3")))
        Rename("a.mp3", "b.mp3")
        Assert.AreEqual({"b.mp3"}, Directory.GetFiles(OnDrive("C", "MP3 Catalogs", "Metal")).Select(AddressOf Path.GetFileName).ToArray())
    End Sub

    <Test> Public Sub RenameEndedUnchangedOrOfTheRootLeavesLabelEditingOff()
        Catalogs("Rock")
        Start()
        ' An unchanged edit shows no message, turns LabelEdit back off and keeps the tree as it
        ' was.
        Assert.AreEqual(0, Rename("Rock", Nothing).Count)
        Assert.IsFalse(Main.TreeView1.LabelEdit)
        Assert.AreEqual({"Rock"}, Children(Main.TreeView1.Nodes(0)))

        Main.TreeView1.SelectedNode = Main.TreeView1.Nodes(0)
        ' On the root, MenuItem22 shows exactly one message and never turns label editing on.
        Dim seen = Answering("OK", Sub() Main.MenuItem22.PerformClick())
        StringAssert.Contains("You cannot rename the root node", seen.Single())
        Assert.IsFalse(Main.TreeView1.LabelEdit)
    End Sub

    <Test> Public Sub ClickingATreeFileReadsItsTagEvenScrolledAndBlankSpaceDoesNothing()
        ' Sixty tracks, t01 to t60 with tags T1 to T60, make the tree taller than its view, so it
        ' has to scroll.
        For track = 1 To 60
            MakeMp3(OnDrive("C", "MP3 Catalogs", "Rock", "t" & track.ToString("00") & ".mp3"), "T" & track)
        Next
        Start()
        NodeOf("Rock").Expand()
        ' With t30 scrolled to the top, its Bounds are in the scrolled view's coordinates. The
        ' point is set 5 pixels inside its left edge at half its height, and the handler must
        ' resolve it to t30, whose tag title is T30.
        Main.TreeView1.TopNode = NodeOf("t30.mp3")
        Application.DoEvents()
        Dim bounds = NodeOf("t30.mp3").Bounds
        Field("pt") = New Drawing.Point(bounds.X + 5, bounds.Y + bounds.Height \ 2)
        Handler("TreeView1_Click")
        Assert.AreEqual("T30", Main.TextTitle.Text)

        ' With the root collapsed, the bottom of the client area is blank, so a click there must
        ' leave the title at T30.
        Main.TreeView1.Nodes(0).Collapse()
        Field("pt") = New Drawing.Point(5, Main.TreeView1.ClientSize.Height - 5)
        Handler("TreeView1_Click")
        Assert.AreEqual("T30", Main.TextTitle.Text)
    End Sub

    <Test> Public Sub DeleteRemovesEmptyCatalogsRecyclesDeeperItemsAndKeepsTheRoot()
        Catalogs("Empty")
        MakeMp3(OnDrive("C", "MP3 Catalogs", "Rock", "a.mp3"), "A")
        Start()
        ' Deleting "Empty" removes the folder itself, while a.mp3 is moved into RECYCLER under
        ' Root. "Rock" remains as the root's only child.
        For Each item In {"Empty", "a.mp3"}
            Main.TreeView1.SelectedNode = NodeOf(item)
            Answering("OK", Sub() Main.MenuItem4.PerformClick())
        Next
        Assert.IsFalse(Directory.Exists(OnDrive("C", "MP3 Catalogs", "Empty")))
        Assert.IsFalse(IO.File.Exists(OnDrive("C", "MP3 Catalogs", "Rock", "a.mp3")))
        Assert.IsTrue(IO.File.Exists(Path.Combine(Root, "RECYCLER", "a.mp3")))
        Assert.AreEqual({"Rock"}, Children(Main.TreeView1.Nodes(0)))

        ' Deleting the root is refused with a single message, and its catalog survives on disk.
        Main.TreeView1.SelectedNode = Main.TreeView1.TopNode
        Dim seen = Answering("OK", Sub() Main.MenuItem4.PerformClick())
        StringAssert.Contains("You cannot delete the root node", seen.Single())
        Assert.IsTrue(Directory.Exists(OnDrive("C", "MP3 Catalogs", "Rock")))
    End Sub

    <Test> Public Sub NewCatalogRightAfterADeleteGoesUnderTheRoot()
        Catalogs("Old")
        Start()
        Main.TreeView1.SelectedNode = NodeOf("Old")
        Answering("OK", Sub() Main.MenuItem4.PerformClick())
        ' Right after the delete, the new catalog must land directly under the root folder and the
        ' root node, not under the deleted "Old".
        Answering("OK", Sub() Main.MenuItem2.PerformClick(), Sub(dialog) If TypeOf dialog Is catalognameform Then DirectCast(dialog, catalognameform).TextBox1.Text = "Pop")
        Assert.AreEqual({"Pop"}, Directory.GetDirectories(Catalogs()).Select(AddressOf Path.GetFileName).ToArray())
        Assert.AreEqual({"Pop"}, Children(Main.TreeView1.Nodes(0)))
    End Sub

    <Test> Public Sub RefreshShowsWhatChangedOnDisk()
        Start()
        ' The folder and file are made after start, so they can only appear through the MenuItem20
        ' refresh.
        MakeMp3(OnDrive("C", "MP3 Catalogs", "Late", "new.mp3"), "New")
        Main.MenuItem20.PerformClick()
        Assert.AreEqual({"Late"}, Children(Main.TreeView1.Nodes(0)))
        Assert.IsNotNull(NodeOf("new.mp3"))
    End Sub
End Class
