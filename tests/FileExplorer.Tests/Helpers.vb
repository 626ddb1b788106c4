
Imports System.Reflection
Imports System.Text

''' <summary>
''' What the tests share: a fresh drive folder for each test, form1 as the program starts it, its
''' private handlers and fields, MP3 files made as bytes, and a hand for the modal dialogs.
''' </summary>
Public MustInherit Class ProgramTest
    Private Const Members As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
    Protected Root As String
    Protected Main As form1

    ''' <summary>Every test gets its own drives: WINDRIVES for the preloaded stand-in, and the working folder.</summary>
    <SetUp> Public Sub MakeDrives()
        Root = Path.Combine(Path.GetTempPath(), "fe-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(Root, "C"))
        Directory.CreateDirectory(Path.Combine(Root, "D"))
        Environment.SetEnvironmentVariable("WINDRIVES", Root)
        Directory.SetCurrentDirectory(Root)
    End Sub

    <TearDown> Public Sub DropDrives()
        If Main IsNot Nothing Then Main.Dispose()
        Main = Nothing
        Directory.SetCurrentDirectory(Path.GetTempPath())
        Directory.Delete(Root, True)
    End Sub

    ''' <summary>Shows the main window, which runs OnLoad as at the program's start.</summary>
    Protected Function Start() As form1
        Main = New form1
        Main.Show()
        Application.DoEvents()
        Return Main
    End Function

    ''' <summary>A path on a stand-in drive, e.g. OnDrive("C", "MP3 Catalogs", "Rock").</summary>
    Protected Function OnDrive(ByVal drive As String, ByVal ParamArray parts() As String) As String
        Return Path.Combine(Root, drive, Path.Combine(parts))
    End Function

    ''' <summary>The first tree node with this text, depth first.</summary>
    Protected Function NodeOf(ByVal text As String, Optional ByVal nodes As TreeNodeCollection = Nothing) As TreeNode
        For Each node As TreeNode In If(nodes, Main.TreeView1.Nodes)
            If node.Text = text Then Return node
            Dim inner = NodeOf(text, node.Nodes)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>A drop of data onto the middle of a tree node or list item, in screen coordinates.</summary>
    Protected Function DropAt(ByVal target As Control, ByVal bounds As Drawing.Rectangle, ByVal data As Object, Optional ByVal format As String = Nothing) As DragEventArgs
        Dim point = target.PointToScreen(New Drawing.Point(bounds.X + bounds.Width \ 2, bounds.Y + bounds.Height \ 2))
        Dim dataObject As New DataObject(If(format, DataFormats.Text), data)
        Return New DragEventArgs(dataObject, 0, point.X, point.Y, DragDropEffects.All, DragDropEffects.Move)
    End Function

    Protected Function Run(ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return GetType(form1).GetMethod(name, Members).Invoke(Main, args)
    End Function

    Protected Sub Handler(ByVal name As String, Optional ByVal e As EventArgs = Nothing)
        Run(name, Main, If(e, EventArgs.Empty))
    End Sub

    Protected Property Field(ByVal name As String) As Object
        Get
            Return GetType(form1).GetField(name, Members).GetValue(Main)
        End Get
        Set(ByVal value As Object)
            GetType(form1).GetField(name, Members).SetValue(Main, value)
        End Set
    End Property

    ''' <summary>
    ''' An MP3 file: an MPEG 1 Layer 3 frame header at 128 kbit/s (FF FB 90 00), silence, and when
    ''' title is given an ID3v1 tag with the fields at their offsets.
    ''' </summary>
    Public Shared Function MakeMp3(ByVal file As String, Optional ByVal title As String = Nothing, Optional ByVal artist As String = "", Optional ByVal album As String = "", Optional ByVal year As String = "", Optional ByVal comment As String = "", Optional ByVal genre As Byte = 0, Optional ByVal audio As Integer = 4000) As String
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Dim data As New List(Of Byte)(New Byte() {&HFF, &HFB, &H90, 0})
        data.AddRange(New Byte(audio - 5) {})
        If title IsNot Nothing Then
            For Each part In {"TAG", title.PadRight(30), artist.PadRight(30), album.PadRight(30), year.PadRight(4), comment.PadRight(30)}
                data.AddRange(Encoding.ASCII.GetBytes(part))
            Next
            data.Add(genre)
        End If
        IO.File.WriteAllBytes(file, data.ToArray())
        Return file
    End Function

    ''' <summary>The ID3v1 field at offset from the file's end, e.g. TagField(f, 95, 30) for the artist.</summary>
    Public Shared Function TagField(ByVal file As String, ByVal fromEnd As Integer, ByVal length As Integer) As String
        Dim bytes = IO.File.ReadAllBytes(file)
        Return Encoding.ASCII.GetString(bytes, bytes.Length - fromEnd, length)
    End Function

    ''' <summary>
    ''' Runs action while a timer answers every modal window that opens (message boxes and
    ''' dialogs) by pressing the button captioned answer, or by closing it; first lets fill work on
    ''' each such window. Returns each window's caption and message.
    ''' </summary>
    Public Shared Function Answering(ByVal answer As String, ByVal action As Action, Optional ByVal fill As Action(Of Form) = Nothing) As List(Of String)
        Dim seen As New List(Of String)
        Dim handled As New HashSet(Of Form), pending As New HashSet(Of Form)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       If Not open.Modal OrElse Not open.Visible OrElse Not pending.Add(open) Then Continue For
                                       If handled.Add(open) Then
                                           Dim text = open.GetType().GetField("msgbox_text", Members)
                                           seen.Add(open.Text & ": " & If(text Is Nothing, "", CStr(text.GetValue(open))))
                                           If fill IsNot Nothing Then fill(open)
                                       End If
                                       ' Answered from the message loop, so that a window this one opens is answered too.
                                       open.BeginInvoke(Sub()
                                                            pending.Remove(open)
                                                            Dim button = FindButton(open, answer)
                                                            If button IsNot Nothing Then button.PerformClick() Else open.Close()
                                                        End Sub)
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
        Return seen
    End Function

    Private Shared Function FindButton(ByVal parent As Control, ByVal text As String) As Button
        For Each c As Control In parent.Controls
            If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = text Then Return DirectCast(c, Button)
            Dim inner = FindButton(c, text)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function
End Class
