Imports System.IO

Partial Public Class form1
    Inherits System.Windows.Forms.Form

    Sub readheader()
        Lblversion.Text = ""
        Lbllayer.Text = ""
        Lblbitrate.Text = ""
        Lblduration.Text = ""
        Lblartist.Text = ""
        Lblalbum.Text = ""
        Lbltitle.Text = ""
        lblyear.Text = ""
        Lblcomment.Text = ""
        Lblheader.Text = ""

        Me.TextArtist.Text = ""
        Me.TextAlbum.Text = ""
        Me.TextTitle.Text = ""
        Me.TextYear.Text = ""
        Me.TextComments.Text = ""

        ' Clearing comes first, so an empty name or missing file leaves no stale tag shown.
        If filename = "" Then Exit Sub
        Dim file As System.IO.FileInfo = _
              New System.IO.FileInfo(filename)

        If file.Exists Then
            ' Shorter files cannot hold the 128-byte tag plus any audio.
            If FileLen(filename) < 129 Then Exit Sub
        Else
            Exit Sub
        End If


        ' open file stream
        fileinput = New FileStream(filename, FileMode.Open, FileAccess.Read)
        ' create binary stream
        binaryinput = New BinaryReader(fileinput)

        ' Runs while the stream is still at position 0, before the seek to the tag.
        GetHeader()



        ' find ID3V1 at-the-end-of-file section 
        fileinput.Position = FileLen(filename) - 128
        ' The ID3v1 tag is the last 128 bytes: "TAG", title 30, artist 30, album 30, year 4,
        ' comment 30, genre 1, so each offset is the previous one minus its field width.
        CurrentTag.Tag = New String(binaryinput.ReadChars(3))

        'did we find the tag?
        If CurrentTag.Tag <> "TAG" Then
            ' Without a tag the fields stay blank; only the duration is worked out.
            fileinput.Close()
            Me.ComboBox1.Text = "Unknown"
            GoTo duration
        End If

        'populate tag with other data
        fileinput.Position = FileLen(filename) - 125

        CurrentTag.Songname = New String(binaryinput.ReadChars(30))

        ' Each field is reached by seeking, not by reading on, because ReadChars decodes with the
        ' reader's default UTF-8 and may use more than one byte per character.
        fileinput.Position = FileLen(filename) - 95
        CurrentTag.artist = New String(binaryinput.ReadChars(30))

        fileinput.Position = FileLen(filename) - 65
        CurrentTag.album = New String(binaryinput.ReadChars(30))

        fileinput.Position = FileLen(filename) - 35
        CurrentTag.year = New String(binaryinput.ReadChars(4))

        fileinput.Position = FileLen(filename) - 31
        CurrentTag.comment = New String(binaryinput.ReadChars(30))

        ' The genre is a number, so its byte is read as it is and not decoded as text.
        fileinput.Position = FileLen(filename) - 1
        CurrentTag.genre = ChrW(binaryinput.ReadByte())

        fileinput.Close()

        Me.Lbltitle.Text = CurrentTag.Songname
        Me.Lblartist.Text = CurrentTag.artist
        Me.Lblalbum.Text = CurrentTag.album
        Me.lblyear.Text = CurrentTag.year

        Me.TextTitle.Text = CurrentTag.Songname.TrimEnd()
        Me.TextArtist.Text = CurrentTag.artist.TrimEnd()
        Me.TextAlbum.Text = CurrentTag.album.TrimEnd()
        Me.TextYear.Text = CurrentTag.year.TrimEnd()

        Me.TextComments.Text = CurrentTag.comment.TrimEnd()
        If AscW(CurrentTag.genre) < Me.ComboBox1.Items.Count Then
            ' The genre byte is used directly as a list index, so ComboBox1 items must be in
            ' genre-number order. Numbers past the list, such as 255 for none, show "Unknown".
            Me.ComboBox1.SelectedItem = Me.ComboBox1.Items(AscW(CurrentTag.genre))
        Else
            Me.ComboBox1.Text = "Unknown"
        End If

duration:
        If Lblbitrate.Text <> "" Then
            Dim totalseconds As Integer
            Dim seconds As Integer
            Dim bits As Long
            Dim time As Double
            ' The length in bits is a Long, so files over 268,435,455 bytes fit too.
            bits = FileLen(filename) * 8

            ' Bitrate is in kbit/s: 4,000,000 bytes at 128 gives 32,000,000 / 128,000 = 250 s,
            ' shown as "4:10".
            totalseconds = CInt(bits / (CDbl(Lblbitrate.Text) * 1000))
            seconds = totalseconds Mod 60
            time = totalseconds / 60

            If seconds < 10 Then
                Lblduration.Text = Int(time) & ":0" & CStr(seconds)
            Else
                Lblduration.Text = Int(time) & ":" & CStr(seconds)

            End If
        Else
            Lblbitrate.Text = ""
        End If

    End Sub

End Class
