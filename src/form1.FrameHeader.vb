' Scans an open binary reader for the first byte 255 followed by two bytes that fall in accepted
' ranges, then turns those two bytes into layer, version and bitrate text on the form's labels.
' GetHeader depends on form state set elsewhere: binaryinput must already sit at offset
' startloopat of the file named by filename. The accepted bytes stay in the verslayer and bitrate
' fields for the mapping step. A separate click handler alternates the ListView sort direction
' using its own clkstate field, which must start at 0 or 1.
Imports System.Windows.Forms
Imports System.DirectoryServices
Imports System.IO
Imports System.Math
Imports System.Data.OleDb
Imports System.Management
Imports Scripting
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.Web.UI
Imports Microsoft.Win32
Partial Public Class form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in two stages: a forward search that stops at the first accepted candidate, then nine
    ''' mapping blocks that read only verslayer and bitrate. Each block tests a pair of verslayer
    ''' values that differ only in the lowest bit, so that bit never changes the result.
    ''' </summary>
    Public Sub GetHeader()
        ' The bound stops three bytes short of FileLen so that reading a candidate (255 plus two
        ' bytes) never passes the last byte. loopint equals the offset of the byte just read only
        ' if binaryinput starts at startloopat. If startloopat is above FileLen - 3, the loop body
        ' never runs.
        For loopint = startloopat To (FileLen(filename) - 3)
            headerbyte = binaryinput.ReadByte
            ' Only a 255 leads to the deeper check; any other byte simply advances the search by
            ' one.
            If headerbyte = 255 Then
                'could be a header
                verslayer = binaryinput.ReadByte
                ' Together with the 255 and verslayer, this forms the three-byte candidate tested
                ' below.
                bitrate = binaryinput.ReadByte
                ' And binds tighter than Or, so each "x > a And x < b" pair is one range.
                ' verslayer must be 226–231, 242–247 or 250–255. bitrate must lie in one of
                ' fourteen eight-wide bands, 16–23, 32–39 up to 224–231, so its upper four bits
                ' are 1 to 14 and its lower four bits are 0 to 7. For example, 144 passes, while
                ' 152 (lower bits 8) and 240 (upper bits 15) fail.
                If (verslayer > 225 And verslayer < 232 Or verslayer > 241 And verslayer < 248 Or verslayer > 249 And verslayer < 256) And (bitrate > 15 And bitrate < 24 Or bitrate > 31 And bitrate < 40 Or bitrate > 47 And bitrate < 56 Or bitrate > 63 And bitrate < 72 Or bitrate > 79 And bitrate < 88 Or bitrate > 95 And bitrate < 104 Or bitrate > 111 And bitrate < 120 Or bitrate > 127 And bitrate < 136 Or bitrate > 143 And bitrate < 152 Or bitrate > 159 And bitrate < 168 Or bitrate > 175 And bitrate < 184 Or bitrate > 191 And bitrate < 200 Or bitrate > 207 And bitrate < 216 Or bitrate > 223 And bitrate < 232) Then
                    'and yes it IS a header!
                    Lblheader.Text = "Header found at " + CStr(loopint) + " Bytes"
                    ' Leaving here keeps the stream three bytes past loopint, with verslayer and
                    ' bitrate holding the accepted bytes.
                    Exit For
                End If
                ' Not a header: the two bytes read after the 255 are tested again from the next
                ' pass, so a sync byte among them is not missed and loopint keeps the position.
                binaryinput.BaseStream.Position -= 2
            End If
        Next
        'VERSION AND LAYER
        If verslayer = 226 Or verslayer = 227 Then
            ' Each block sets layer and version from verslayer, then picks a number from the upper
            ' four bits of bitrate. The number depends on the block: band 144–151 gives 80 here,
            ' but 128 for 250/251 and 288 for 254/255.
            Lbllayer.Text = "Layer 3"
            Lblversion.Text = "Version 2.5"
            ' With implicit conversion, the integer becomes its string form, so the label shows
            ' "8".
            If bitrate > 15 And bitrate < 24 Then Lblbitrate.Text = 8
            If bitrate > 31 And bitrate < 40 Then Lblbitrate.Text = 16
            If bitrate > 47 And bitrate < 56 Then Lblbitrate.Text = 24
            If bitrate > 63 And bitrate < 72 Then Lblbitrate.Text = 32
            If bitrate > 79 And bitrate < 88 Then Lblbitrate.Text = 40
            If bitrate > 95 And bitrate < 104 Then Lblbitrate.Text = 48
            If bitrate > 111 And bitrate < 120 Then Lblbitrate.Text = 56
            If bitrate > 127 And bitrate < 136 Then Lblbitrate.Text = 64
            If bitrate > 143 And bitrate < 152 Then Lblbitrate.Text = 80
            If bitrate > 159 And bitrate < 168 Then Lblbitrate.Text = 96
            If bitrate > 175 And bitrate < 184 Then Lblbitrate.Text = 112
            If bitrate > 191 And bitrate < 200 Then Lblbitrate.Text = 128
            If bitrate > 207 And bitrate < 216 Then Lblbitrate.Text = 144
            If bitrate > 223 And bitrate < 232 Then Lblbitrate.Text = 160
        End If

        ' Uses the same numbers as 226/227, from 8 to 160; only the layer text differs.
        If verslayer = 228 Or verslayer = 229 Then
            Lbllayer.Text = "Layer 2"
            Lblversion.Text = "Version 2.5"
            If bitrate > 15 And bitrate < 24 Then Lblbitrate.Text = 8
            If bitrate > 31 And bitrate < 40 Then Lblbitrate.Text = 16
            If bitrate > 47 And bitrate < 56 Then Lblbitrate.Text = 24
            If bitrate > 63 And bitrate < 72 Then Lblbitrate.Text = 32
            If bitrate > 79 And bitrate < 88 Then Lblbitrate.Text = 40
            If bitrate > 95 And bitrate < 104 Then Lblbitrate.Text = 48
            If bitrate > 111 And bitrate < 120 Then Lblbitrate.Text = 56
            If bitrate > 127 And bitrate < 136 Then Lblbitrate.Text = 64
            If bitrate > 143 And bitrate < 152 Then Lblbitrate.Text = 80
            If bitrate > 159 And bitrate < 168 Then Lblbitrate.Text = 96
            If bitrate > 175 And bitrate < 184 Then Lblbitrate.Text = 112
            If bitrate > 191 And bitrate < 200 Then Lblbitrate.Text = 128
            If bitrate > 207 And bitrate < 216 Then Lblbitrate.Text = 144
            If bitrate > 223 And bitrate < 232 Then Lblbitrate.Text = 160
        End If

        ' For 230/231 the column starts at 32 and ends at 256, so band 16–23 gives 32 instead of
        ' 8.
        If verslayer = 230 Or verslayer = 231 Then
            Lbllayer.Text = "Layer 1"
            Lblversion.Text = "Version 2.5"
            If bitrate > 15 And bitrate < 24 Then Lblbitrate.Text = 32
            If bitrate > 31 And bitrate < 40 Then Lblbitrate.Text = 48
            If bitrate > 47 And bitrate < 56 Then Lblbitrate.Text = 56
            If bitrate > 63 And bitrate < 72 Then Lblbitrate.Text = 64
            If bitrate > 79 And bitrate < 88 Then Lblbitrate.Text = 80
            If bitrate > 95 And bitrate < 104 Then Lblbitrate.Text = 96
            If bitrate > 111 And bitrate < 120 Then Lblbitrate.Text = 112
            If bitrate > 127 And bitrate < 136 Then Lblbitrate.Text = 128
            If bitrate > 143 And bitrate < 152 Then Lblbitrate.Text = 144
            If bitrate > 159 And bitrate < 168 Then Lblbitrate.Text = 160
            If bitrate > 175 And bitrate < 184 Then Lblbitrate.Text = 176
            If bitrate > 191 And bitrate < 200 Then Lblbitrate.Text = 192
            If bitrate > 207 And bitrate < 216 Then Lblbitrate.Text = 224
            If bitrate > 223 And bitrate < 232 Then Lblbitrate.Text = 256
        End If

        ' Same numbers as 226/227 and 228/229; only the version text differs.
        If verslayer = 242 Or verslayer = 243 Then
            Lbllayer.Text = "Layer 3"
            Lblversion.Text = "Version 2.0"
            If bitrate > 15 And bitrate < 24 Then Lblbitrate.Text = 8
            If bitrate > 31 And bitrate < 40 Then Lblbitrate.Text = 16
            If bitrate > 47 And bitrate < 56 Then Lblbitrate.Text = 24
            If bitrate > 63 And bitrate < 72 Then Lblbitrate.Text = 32
            If bitrate > 79 And bitrate < 88 Then Lblbitrate.Text = 40
            If bitrate > 95 And bitrate < 104 Then Lblbitrate.Text = 48
            If bitrate > 111 And bitrate < 120 Then Lblbitrate.Text = 56
            If bitrate > 127 And bitrate < 136 Then Lblbitrate.Text = 64
            If bitrate > 143 And bitrate < 152 Then Lblbitrate.Text = 80
            If bitrate > 159 And bitrate < 168 Then Lblbitrate.Text = 96
            If bitrate > 175 And bitrate < 184 Then Lblbitrate.Text = 112
            If bitrate > 191 And bitrate < 200 Then Lblbitrate.Text = 128
            If bitrate > 207 And bitrate < 216 Then Lblbitrate.Text = 144
            If bitrate > 223 And bitrate < 232 Then Lblbitrate.Text = 160
        End If

        ' Same numbers again, 8 to 160, with "Layer 2" and "Version 2.0".
        If verslayer = 244 Or verslayer = 245 Then
            Lbllayer.Text = "Layer 2"
            Lblversion.Text = "Version 2.0"
            If bitrate > 15 And bitrate < 24 Then Lblbitrate.Text = 8
            If bitrate > 31 And bitrate < 40 Then Lblbitrate.Text = 16
            If bitrate > 47 And bitrate < 56 Then Lblbitrate.Text = 24
            If bitrate > 63 And bitrate < 72 Then Lblbitrate.Text = 32
            If bitrate > 79 And bitrate < 88 Then Lblbitrate.Text = 40
            If bitrate > 95 And bitrate < 104 Then Lblbitrate.Text = 48
            If bitrate > 111 And bitrate < 120 Then Lblbitrate.Text = 56
            If bitrate > 127 And bitrate < 136 Then Lblbitrate.Text = 64
            If bitrate > 143 And bitrate < 152 Then Lblbitrate.Text = 80
            If bitrate > 159 And bitrate < 168 Then Lblbitrate.Text = 96
            If bitrate > 175 And bitrate < 184 Then Lblbitrate.Text = 112
            If bitrate > 191 And bitrate < 200 Then Lblbitrate.Text = 128
            If bitrate > 207 And bitrate < 216 Then Lblbitrate.Text = 144
            If bitrate > 223 And bitrate < 232 Then Lblbitrate.Text = 160
        End If

        ' Repeats the 230/231 column exactly, 32 to 256.
        If verslayer = 246 Or verslayer = 247 Then
            Lbllayer.Text = "Layer 1"
            Lblversion.Text = "Version 2.0"
            If bitrate > 15 And bitrate < 24 Then Lblbitrate.Text = 32
            If bitrate > 31 And bitrate < 40 Then Lblbitrate.Text = 48
            If bitrate > 47 And bitrate < 56 Then Lblbitrate.Text = 56
            If bitrate > 63 And bitrate < 72 Then Lblbitrate.Text = 64
            If bitrate > 79 And bitrate < 88 Then Lblbitrate.Text = 80
            If bitrate > 95 And bitrate < 104 Then Lblbitrate.Text = 96
            If bitrate > 111 And bitrate < 120 Then Lblbitrate.Text = 112
            If bitrate > 127 And bitrate < 136 Then Lblbitrate.Text = 128
            If bitrate > 143 And bitrate < 152 Then Lblbitrate.Text = 144
            If bitrate > 159 And bitrate < 168 Then Lblbitrate.Text = 160
            If bitrate > 175 And bitrate < 184 Then Lblbitrate.Text = 176
            If bitrate > 191 And bitrate < 200 Then Lblbitrate.Text = 192
            If bitrate > 207 And bitrate < 216 Then Lblbitrate.Text = 224
            If bitrate > 223 And bitrate < 232 Then Lblbitrate.Text = 256
        End If

        ' Worked example: the bytes 255, 251, 144 give "Layer 3", "Version 1.0" and 128, because
        ' 144 falls in band 144–151.
        If verslayer = 250 Or verslayer = 251 Then
            Lbllayer.Text = "Layer 3"
            Lblversion.Text = "Version 1.0"
            If bitrate > 15 And bitrate < 24 Then Lblbitrate.Text = 32
            If bitrate > 31 And bitrate < 40 Then Lblbitrate.Text = 40
            If bitrate > 47 And bitrate < 56 Then Lblbitrate.Text = 48
            If bitrate > 63 And bitrate < 72 Then Lblbitrate.Text = 56
            If bitrate > 79 And bitrate < 88 Then Lblbitrate.Text = 64
            If bitrate > 95 And bitrate < 104 Then Lblbitrate.Text = 80
            If bitrate > 111 And bitrate < 120 Then Lblbitrate.Text = 96
            If bitrate > 127 And bitrate < 136 Then Lblbitrate.Text = 112
            If bitrate > 143 And bitrate < 152 Then Lblbitrate.Text = 128
            If bitrate > 159 And bitrate < 168 Then Lblbitrate.Text = 160
            If bitrate > 175 And bitrate < 184 Then Lblbitrate.Text = 192
            If bitrate > 191 And bitrate < 200 Then Lblbitrate.Text = 224
            If bitrate > 207 And bitrate < 216 Then Lblbitrate.Text = 256
            If bitrate > 223 And bitrate < 232 Then Lblbitrate.Text = 320
        End If

        ' This column runs from 32 to 384; band 16–23 gives 32 and band 224–231 gives 384.
        If verslayer = 252 Or verslayer = 253 Then
            Lbllayer.Text = "Layer 2"
            Lblversion.Text = "Version 1.0"
            If bitrate > 15 And bitrate < 24 Then Lblbitrate.Text = 32
            If bitrate > 31 And bitrate < 40 Then Lblbitrate.Text = 48
            If bitrate > 47 And bitrate < 56 Then Lblbitrate.Text = 56
            If bitrate > 63 And bitrate < 72 Then Lblbitrate.Text = 64
            If bitrate > 79 And bitrate < 88 Then Lblbitrate.Text = 80
            If bitrate > 95 And bitrate < 104 Then Lblbitrate.Text = 96
            If bitrate > 111 And bitrate < 120 Then Lblbitrate.Text = 112
            If bitrate > 127 And bitrate < 136 Then Lblbitrate.Text = 128
            If bitrate > 143 And bitrate < 152 Then Lblbitrate.Text = 160
            If bitrate > 159 And bitrate < 168 Then Lblbitrate.Text = 192
            If bitrate > 175 And bitrate < 184 Then Lblbitrate.Text = 224
            If bitrate > 191 And bitrate < 200 Then Lblbitrate.Text = 256
            If bitrate > 207 And bitrate < 216 Then Lblbitrate.Text = 320
            If bitrate > 223 And bitrate < 232 Then Lblbitrate.Text = 384
        End If

        ' Steps by 32 per band, so upper four bits n give 32 × n. For example, 1 gives 32, 9
        ' (bitrate 144–151) gives 288, and 14 gives 448.
        If verslayer = 254 Or verslayer = 255 Then
            Lbllayer.Text = "Layer 1"
            Lblversion.Text = "Version 1.0"
            If bitrate > 15 And bitrate < 24 Then Lblbitrate.Text = 32
            If bitrate > 31 And bitrate < 40 Then Lblbitrate.Text = 64
            If bitrate > 47 And bitrate < 56 Then Lblbitrate.Text = 96
            If bitrate > 63 And bitrate < 72 Then Lblbitrate.Text = 128
            If bitrate > 79 And bitrate < 88 Then Lblbitrate.Text = 160
            If bitrate > 95 And bitrate < 104 Then Lblbitrate.Text = 192
            If bitrate > 111 And bitrate < 120 Then Lblbitrate.Text = 224
            If bitrate > 127 And bitrate < 136 Then Lblbitrate.Text = 256
            If bitrate > 143 And bitrate < 152 Then Lblbitrate.Text = 288
            If bitrate > 159 And bitrate < 168 Then Lblbitrate.Text = 320
            If bitrate > 175 And bitrate < 184 Then Lblbitrate.Text = 352
            If bitrate > 191 And bitrate < 200 Then Lblbitrate.Text = 384
            If bitrate > 207 And bitrate < 216 Then Lblbitrate.Text = 416
            If bitrate > 223 And bitrate < 232 Then Lblbitrate.Text = 448
        End If

        ' The message appears only when no block above wrote a bitrate, which requires Lblbitrate
        ' to be empty when GetHeader begins. A verslayer outside the nine accepted pairs leaves
        ' the layer, version and bitrate labels untouched.
        If Lblbitrate.Text = "" Then
            Lblheader.Text = "Unable to locate reliable header!"
        End If
    End Sub
    ''' <summary>
    ''' One shared toggle serves every column, so the direction alternates per click and not per
    ''' column. After one click on column A, the first click on column B passes True.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' clkstate is a form field, not tied to a column; any value other than 0 or 1 makes every
        ' click do nothing.
        If clkstate = 0 Then
            ' Assigning a new ListViewItemSorter makes the ListView sort its items right away,
            ' keyed on the clicked column with False as the second argument.
            ListView1.ListViewItemSorter = New SortOrder(e.Column, False)
            clkstate = 1
        Else
            ' Moving back to 0 here lets the next click pass False again, which completes the
            ' two-state cycle.
            If clkstate = 1 Then
                ListView1.ListViewItemSorter = New SortOrder(e.Column, True)
                clkstate = 0
            End If
        End If
    End Sub
End Class
