''' <summary>Reading and writing ID3v1 tags through the tag panel's code.</summary>
<TestFixture> Public Class TagTests
    Inherits ProgramTest

    ''' <summary>
    ''' MakeMp3 gets a title, artist, album, year, comment, genre 17 and 32000 audio bytes. At 128
    ''' kbps, which is 16000 bytes a second, that audio lasts two seconds, so the panel shows 0:02.
    ''' In the standard ID3v1 genre list, index 17 is Rock.
    ''' </summary>
    <Test> Public Sub ReadHeaderFillsThePanelFromFrameHeaderAndTag()
        Start()
        Field("filename") = MakeMp3(OnDrive("D", "a.mp3"), "Song", "Band", "Record", "1999", "Note", 17, 32000)
        Main.readheader()
        Assert.AreEqual("Version 1.0", Main.Lblversion.Text)
        Assert.AreEqual("Layer 3", Main.Lbllayer.Text)
        Assert.AreEqual("128", Main.Lblbitrate.Text)
        ' A frame header at offset 0 means the very first bytes of the file already hold a valid
        ' frame sync.
        Assert.AreEqual("Header found at 0 Bytes", Main.Lblheader.Text)
        Assert.AreEqual("0:02", Main.Lblduration.Text)
        Assert.AreEqual({"Song", "Band", "Record", "1999", "Note"}, {Main.TextTitle.Text, Main.TextArtist.Text, Main.TextAlbum.Text, Main.TextYear.Text, Main.TextComments.Text})
        Assert.AreEqual("Rock", Main.ComboBox1.Text)
    End Sub

    <Test> Public Sub ReadHeaderReportsFilesWithoutHeaderAndClearsForMissingOnes()
        Start()
        Dim noHeader = OnDrive("D", "b.mp3")
        ' Four hundred zero bytes contain no FF sync byte, so the scan finds nothing and the
        ' bitrate label stays empty.
        IO.File.WriteAllBytes(noHeader, New Byte(399) {})
        Field("filename") = noHeader
        Main.readheader()
        Assert.AreEqual("Unable to locate reliable header!", Main.Lblheader.Text)
        Assert.AreEqual("", Main.Lblbitrate.Text)

        ' The title is set to a stale value first, so the next read must actively clear the fields
        ' for a file that does not exist.
        Main.TextTitle.Text = "stale"
        Field("filename") = OnDrive("D", "missing.mp3")
        Main.readheader()
        Assert.AreEqual("", Main.TextTitle.Text)
    End Sub

    <Test> Public Sub ReadHeaderLeavesTheFieldsBlankForAFileWithoutATag()
        Start()
        ' Genre 17 is selected beforehand, so "Unknown" can only come from the read resetting the
        ' combo for a file with no tag.
        Main.ComboBox1.SelectedIndex = 17
        Field("filename") = MakeMp3(OnDrive("D", "a.mp3"), audio:=32000)
        Main.readheader()
        Assert.AreEqual({"", "", "", "", ""}, {Main.TextTitle.Text, Main.TextArtist.Text, Main.TextAlbum.Text, Main.TextYear.Text, Main.TextComments.Text})
        Assert.AreEqual("", Main.Lbltitle.Text)
        Assert.AreEqual("Unknown", Main.ComboBox1.Text)
        Assert.AreEqual("0:02", Main.Lblduration.Text)
    End Sub

    <Test> Public Sub ReadHeaderTestsEveryByteAfterAFalseSyncAndStopsAtTheEnd()
        Start()
        Dim file = OnDrive("D", "a.mp3")
        ' FF at offset 0 is followed by 00, and FF at offset 3 is followed by another FF, so both
        ' are false syncs. The real header FF FB 90 sits at offset 4: MPEG-1 Layer III, bitrate
        ' index 9, which is 128 kbps. It is reached only if the scan steps forward one byte at a
        ' time.
        Dim data = New Byte() {&HFF, 0, 0, &HFF, &HFF, &HFB, &H90, 0}.Concat(New Byte(199) {}).ToArray()
        IO.File.WriteAllBytes(file, data)
        Field("filename") = file
        Main.readheader()
        Assert.AreEqual("Header found at 4 Bytes", Main.Lblheader.Text)
        Assert.AreEqual("128", Main.Lblbitrate.Text)

        ' Three hundred bytes of repeated FF 00 00 make every sync false, so the scan must stop at
        ' the end of the file and report failure.
        IO.File.WriteAllBytes(file, Enumerable.Repeat(New Byte() {&HFF, 0, 0}, 100).SelectMany(Function(b) b).ToArray())
        Main.readheader()
        Assert.AreEqual("Unable to locate reliable header!", Main.Lblheader.Text)
    End Sub

    <Test> Public Sub WriteHeaderOverwritesAnExistingTag()
        Start()
        Dim file = MakeMp3(OnDrive("D", "a.mp3"), "Old", "Old", "Old", "1980", "Old", 1)
        Field("filename") = file
        Main.TextTitle.Text = "New title"
        Main.TextArtist.Text = "New artist"
        Main.TextAlbum.Text = "New album"
        Main.TextYear.Text = "2001"
        Main.TextComments.Text = "Fine"
        Main.ComboBox1.SelectedIndex = 13
        Main.writeheader()
        ' The file is still 4000 audio bytes plus one 128-byte tag, so the old tag was overwritten
        ' in place rather than a second tag appended.
        Assert.AreEqual(4128, New FileInfo(file).Length)
        ' Reading 127 bytes from 128 before the end covers "TAG" and the title, artist, album,
        ' year and comment fields. Each text field is padded with spaces to 30 characters, and the
        ' year takes 4.
        Assert.AreEqual("TAG" & "New title".PadRight(30) & "New artist".PadRight(30) & "New album".PadRight(30) & "2001" & "Fine".PadRight(30), TagField(file, 128, 127))
        Assert.AreEqual(13, IO.File.ReadAllBytes(file).Last())
    End Sub

    <Test> Public Sub WriteHeaderAppendsATagOnlyWhenTheWarningIsAccepted()
        Start()
        Dim file = MakeMp3(OnDrive("D", "a.mp3"))
        Field("filename") = file
        Main.TextTitle.Text = "Title"
        Main.TextYear.Text = "99"
        ' The first write is answered with Cancel. Exactly one warning appears, and the file keeps
        ' its 4000 bytes.
        Dim seen = Answering("Cancel", Sub() Main.writeheader())
        Assert.AreEqual(1, seen.Count)
        StringAssert.StartsWith("ID3V1 Tag Error", seen(0))
        Assert.AreEqual(4000, New FileInfo(file).Length)

        ' After OK, the 128-byte tag is appended at the end of the file.
        Answering("OK", Sub() Main.writeheader())
        Assert.AreEqual(4128, New FileInfo(file).Length)
        Assert.AreEqual("TAG" & "Title".PadRight(30), TagField(file, 128, 33))
        ' Thirty-five bytes before the end is where the year starts (128 − 35 = 93 = 3 + 3 × 30).
        ' The two-digit year is padded to four characters, and the empty comment is written as
        ' spaces.
        Assert.AreEqual("99  " & New String(" "c, 31), TagField(file, 35, 35))
    End Sub

    <Test> Public Sub NoGenreSelectedIsWrittenAsNoneAndReadBackAsUnknown()
        Start()
        ' Both files start with genre 3, so 255 can only come from the writes in this test.
        Dim files = {MakeMp3(OnDrive("D", "a.mp3"), "A", genre:=3), MakeMp3(OnDrive("D", "b.mp3"), "B", genre:=3)}
        Main.ComboBox1.SelectedIndex = -1
        Field("filename") = files(0)
        Main.writeheader()
        ' The second file goes through the batch path, Button1_Click with GenreBox ticked, while
        ' the first goes through writeheader.
        Main.ListView1.Items.Add(New ListViewItem({"b.mp3", "", files(1)})).Selected = True
        Main.GenreBox.Checked = True
        Handler("Button1_Click")
        For Each file In files
            Assert.AreEqual(255, IO.File.ReadAllBytes(file).Last())
            ' Opening the file with FileShare.None fails if either write path left the file open.
            IO.File.Open(file, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
            ' Index 0 is preset, so "Unknown" has to come from reading the 255 byte.
            Main.ComboBox1.SelectedIndex = 0
            Field("filename") = file
            Main.readheader()
            Assert.AreEqual("Unknown", Main.ComboBox1.Text)
        Next
    End Sub

    <Test> Public Sub BatchWriterWritesOnlyTheTickedFieldsToEverySelectedFile()
        Start()
        ' Bytes 95 from the end hold the artist, 65 the album and 35 the year. The last byte holds
        ' the genre.
        Dim files = {MakeMp3(OnDrive("D", "a.mp3"), "A", "Old", "Old", "1980", "", 1), MakeMp3(OnDrive("D", "b.mp3"), "B", "Old", "Old", "1980", "", 1)}
        For Each file In files
            Main.ListView1.Items.Add(New ListViewItem({Path.GetFileName(file), Path.GetDirectoryName(file), file})).Selected = True
        Next
        Main.TextArtist.Text = "Batch"
        Main.TextAlbum.Text = "Not written"
        Main.TextYear.Text = "2020"
        Main.ComboBox1.SelectedIndex = 8
        Main.ArtistBox.Checked = True
        Main.YearBox.Checked = True
        Main.GenreBox.Checked = True
        ' Ticking any of the field boxes enables Button1.
        Assert.IsTrue(Main.Button1.Enabled)
        Handler("Button1_Click")
        For Each file In files
            Assert.AreEqual("Batch".PadRight(30), TagField(file, 95, 30))
            Assert.AreEqual("Old".PadRight(30), TagField(file, 65, 30))
            Assert.AreEqual("2020", TagField(file, 35, 4))
            Assert.AreEqual(8, IO.File.ReadAllBytes(file).Last())
        Next
        ' After a batch write, every tick is cleared and the button is disabled again.
        Assert.IsFalse(Main.ArtistBox.Checked Or Main.YearBox.Checked Or Main.GenreBox.Checked Or Main.Button1.Enabled)
    End Sub
End Class
