''' <summary>The jobs that hand a file to Windows: the listing, the mail, playing a track, help and Explorer.</summary>
<TestFixture> Public Class WindowsTests
    Inherits ProgramTest

    ''' <summary>Waits until the document opener stand-in has been started with count documents.</summary>
    Private Function Opened(ByVal count As Integer) As String()
        ' The log is polled up to 100 times, 50 ms apart, which is about five seconds. Whatever
        ' lines exist are then returned, or an empty array if there are none, so a shortfall shows
        ' up as a failed comparison.
        Dim log = Path.Combine(Root, "opened.log")
        For i = 1 To 100
            If IO.File.Exists(log) AndAlso IO.File.ReadAllLines(log).Length >= count Then Exit For
            Threading.Thread.Sleep(50)
        Next
        Return If(IO.File.Exists(log), IO.File.ReadAllLines(log), New String() {})
    End Function

    ''' <summary>
    ''' The catalogs are made before Start, so the program sees Rock and Jazz, each holding one
    ''' tagged track, from the beginning.
    ''' </summary>
    Private Sub Catalogued()
        MakeMp3(OnDrive("C", "MP3 Catalogs", "Rock", "a.mp3"), "A")
        MakeMp3(OnDrive("C", "MP3 Catalogs", "Jazz", "b.mp3"), "B")
        Start()
    End Sub

    <Test> Public Sub PrintListsEveryCatalogWithBitratesAndOpensTheListing()
        Catalogued()
        ' Each of the two menu items rewrites the listing and opens it, so the log gets two lines.
        For Each item In {Main.MenuItem17, Main.MenuItem18}
            item.PerformClick()
        Next
        Dim listing = IO.File.ReadAllText(OnDrive("C", "MP3 Catalogs", "mp3list.txt"))
        ' Each catalog section starts with its name between runs of 25 dashes. Each track follows
        ' as name, tab, then bitrate.
        StringAssert.Contains("------------------------- Rock -------------------------", listing)
        StringAssert.Contains("a.mp3" & vbTab & "(128 Kbps)", listing)
        StringAssert.Contains("b.mp3" & vbTab & "(128 Kbps)", listing)
        Assert.AreEqual({OnDrive("C", "MP3 Catalogs", "mp3list.txt"), OnDrive("C", "MP3 Catalogs", "mp3list.txt")}, Opened(2))
    End Sub

    ''' <summary>Opens the e-mail form through MenuItem15, filled in for friend@example.org from me@example.org through server.</summary>
    Private Function MailForm(ByVal server As String) As Email_Form
        Main.MenuItem15.PerformClick()
        Dim mail = Application.OpenForms.OfType(Of Email_Form)().Single()
        mail.TextTo.Text = "friend@example.org"
        mail.TextFrom.Text = "me@example.org"
        mail.TextServer.Text = server
        Return mail
    End Function

    <Test> Public Sub EmailSendsTheListingToTheSmtpServer()
        Catalogued()
        ' SMTP_LOG is shared between runs, so only the text added after its current length is
        ' checked.
        Dim log = Environment.GetEnvironmentVariable("SMTP_LOG")
        Dim before = If(IO.File.Exists(log), IO.File.ReadAllText(log).Length, 0)
        Dim mail = MailForm("localhost")
        ' The subject includes Root, which ties the received message to this test.
        mail.TextSubject.Text = "Listing " & Root
        Dim seen = Answering("OK", Sub() mail.ButtonSend.PerformClick())
        StringAssert.Contains("Email sent successfully!", seen.Single())
        ' After a successful send, the confirmation is shown and the form is disposed.
        Assert.IsTrue(mail.IsDisposed)
        Dim received = IO.File.ReadAllText(log).Substring(before)
        StringAssert.Contains("To: <friend@example.org>", received)
        StringAssert.Contains("From: <me@example.org>", received)
        StringAssert.Contains("Subject: Listing " & Root, received)
        StringAssert.Contains("a.mp3" & vbTab & "(128 Kbps)", received)
    End Sub

    ''' <summary>
    ''' An unresolvable host puts its name in the error message. The form still closes, and the main
    ''' window stays open.
    ''' </summary>
    <Test> Public Sub EmailToAServerThatCannotBeFoundShowsTheErrorAndClosesTheForm()
        Catalogued()
        Dim mail = MailForm("nosuchhost.invalid")
        Dim seen = Answering("OK", Sub() mail.ButtonSend.PerformClick())
        StringAssert.Contains("nosuchhost.invalid", seen.Single())
        Assert.IsTrue(mail.IsDisposed)
        Assert.IsTrue(Main.Visible)
    End Sub

    <Test> Public Sub PlayingATrackOpensItFromSearchResultsAndCatalogs()
        Catalogued()
        Dim track = OnDrive("C", "MP3 Catalogs", "Rock", "a.mp3")
        ' The search result stores the track's drive-letter form, while the log records the path
        ' as the test sees it.
        Main.ListView1.Items.Add(New ListViewItem({"a.mp3", "", track.Replace(Root & "/C/", "C:\")})).Selected = True
        Run("ListView1_DoubleClick", Main.ListView1, EventArgs.Empty)
        Main.MenuItem7.PerformClick()
        Main.TreeView1.SelectedNode = NodeOf("Rock")
        ' Selecting the Rock node and organizing its folder fills ListView2 with that catalog's
        ' track.
        Main.directorysearchorganize("C:\MP3 Catalogs\Rock")
        Main.ListView2.Items(0).Selected = True
        Run("ListView2_DoubleClick", Main.ListView2, EventArgs.Empty)
        Main.MenuItem38.PerformClick()
        ' The double-click in the results, the double-click in the catalog and MenuItem38 each
        ' open the same track once.
        Assert.AreEqual({track, track, track}, Opened(3))
    End Sub

    <Test> Public Sub HelpShowsTheHelpFileAndExplorerStartsTheFileManager()
        Start()
        ' The help script sits beside WINOPENER, and what it prints is the path the help item must
        ' hand over to be opened.
        Dim stubs = Path.GetDirectoryName(Environment.GetEnvironmentVariable("WINOPENER"))
        Dim install As New ProcessStartInfo(Path.Combine(stubs, "help")) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Dim help = Process.Start(install).StandardOutput.ReadToEnd().Trim()
        Directory.CreateDirectory(OnDrive("C", "windows"))
        ' The script writes the word "explorer" to the same log, so starting the file manager can
        ' be checked the same way.
        IO.File.WriteAllText(OnDrive("C", "windows", "explorer.exe"), "#!/bin/sh" & vbLf & "echo explorer >> ""$WINDRIVES/opened.log""" & vbLf)
        Main.MenuItem9.PerformClick()
        Assert.AreEqual({help}, Opened(1))
        ' explorer.exe becomes executable only here, after the help check, so the second log line
        ' can only come from MenuItem41.
        Shell("chmod +x """ & OnDrive("C", "windows", "explorer.exe") & """", AppWinStyle.Hide, True)
        Main.MenuItem7.PerformClick()
        Main.MenuItem41.PerformClick()
        Assert.AreEqual({help, "explorer"}, Opened(2))
    End Sub
End Class
