''' <summary>Sorting the listing and the search results, and the view and toolbar switches.</summary>
<TestFixture> Public Class ViewTests
    Inherits ProgramTest

    <Test> Public Sub SetSortedTextSortsTheListingLinesIgnoringCase()
        Start()
        ' The listing file is written with mixed case and out of order.
        IO.File.WriteAllText(OnDrive("C", "MP3 Catalogs", "mp3list.txt"), "b.mp3" & vbCrLf & "C.mp3" & vbCrLf & "a.mp3" & vbCrLf)
        Main.setsortedtext()
        ' The lines come back ascending and in lower case, so "C.mp3" appears as "c.mp3".
        Assert.AreEqual("a.mp3" & vbCrLf & "b.mp3" & vbCrLf & "c.mp3" & vbCrLf, CType(Field("printtext"), TextBox).Text)
        Dim five = {"", "e", "d", "c", "b", "a"}
        ' With a count of 5, the entries at indices 1 to 5 are sorted. The empty string at index 0
        ' stays first.
        Main.shellsort(five, 5)
        Assert.AreEqual({"", "a", "b", "c", "d", "e"}, five)
    End Sub

    <Test> Public Sub ColumnClickSortsSearchResultsUpThenDown()
        Start()
        For Each name In {"b", "c", "a"}
            Main.ListView1.Items.Add(New ListViewItem({name, "", ""}))
        Next
        ' A first click on column 0 sorts ascending, and a second click on the same column
        ' reverses the order.
        Handler("ListView1_ColumnClick", New ColumnClickEventArgs(0))
        Assert.AreEqual({"a", "b", "c"}, Main.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
        Handler("ListView1_ColumnClick", New ColumnClickEventArgs(0))
        Assert.AreEqual({"c", "b", "a"}, Main.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
    End Sub

    <Test> Public Sub ViewMenusSwitchBothListsAndKeepTheirChecksInStep()
        Start()
        ' One view item changes both lists and checks its partner item, MenuItem28 with 30 and 27
        ' with 29.
        Main.MenuItem30.PerformClick()
        Assert.AreEqual(View.LargeIcon, Main.ListView1.View)
        Assert.AreEqual(View.LargeIcon, Main.ListView2.View)
        Assert.IsTrue(Main.MenuItem28.Checked And Main.MenuItem30.Checked)
        Main.MenuItem27.PerformClick()
        Assert.AreEqual(View.Details, Main.ListView2.View)
        Assert.IsTrue(Main.MenuItem29.Checked And Not Main.MenuItem30.Checked)
        Main.MenuItem28.PerformClick()
        Main.MenuItem29.PerformClick()
        Assert.AreEqual(View.Details, Main.ListView1.View)
    End Sub

    <Test> Public Sub ToolbarMenuHidesTheToolbarAndGivesItsRoomBack()
        Start()
        Dim top = Main.TreeView1.Top, height = Main.TreeView1.Height, bar = Main.ToolBar1.Height
        ' Hiding the toolbar moves the tree up by the toolbar's height and makes it that much
        ' taller, so no empty band is left.
        Main.MenuItem6.PerformClick()
        Assert.IsFalse(Main.ToolBar1.Visible Or Main.MenuItem6.Checked)
        Assert.AreEqual(top - bar, Main.TreeView1.Top)
        Assert.AreEqual(height + bar, Main.TreeView1.Height)
        Main.MenuItem6.PerformClick()
        Assert.IsTrue(Main.ToolBar1.Visible And Main.MenuItem6.Checked)
        Assert.AreEqual(top, Main.TreeView1.Top)
    End Sub

    <Test> Public Sub ResizingKeepsTheLowerPanelsUnderTheListAndInsideTheForm()
        Start()
        ' The gap between the list and the lower panels is measured at the first size and must
        ' stay the same after each resize.
        Dim gap As Integer? = Nothing
        For Each size In {New Drawing.Size(1080, 640), New Drawing.Size(800, 450), New Drawing.Size(1000, 600)}
            Main.Size = size
            ' DoEvents lets the resize handlers run before positions are checked.
            Application.DoEvents()
            If gap Is Nothing Then gap = Main.GroupBox1.Top - Main.ListView1.Bottom
            Assert.That(gap, [Is].AtLeast(0))
            For Each panel As Control In {Main.GroupBox1, Main.TabControl1}
                Assert.AreEqual(gap, panel.Top - Main.ListView1.Bottom)
                ' The panels must end above the status bar at every size tried.
                Assert.LessOrEqual(panel.Bottom, Main.StatusBar1.Top)
            Next
            Assert.AreEqual(Main.ListView1.Right, Main.TabControl1.Right)
            Assert.LessOrEqual(Main.TabControl1.Right, Main.ClientSize.Width)
        Next
    End Sub
End Class
