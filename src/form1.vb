' Declares the main window's controls, the state its handlers share, a shell32 file-operation
' import with its flag constants and struct, and a record of seven tag text fields. The fields are
' the working state that handlers fill and pass between each other: the open stream with its
' reader and writer, the current tag and the shell struct. Option Strict Off lets assignments
' narrow types and calls bind late without casts. Option Explicit On still rejects any variable
' used without a declaration.
Option Strict Off
Option Explicit On 
Imports System.Threading
Imports System.IO
Imports System.io.File
Imports System.Drawing.Image
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.DirectoryServices
Imports Microsoft.VisualBasic

Imports System.Management
Imports System.ComponentModel

Partial Public Class form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Declared WithEvents so that a method with a Handles clause on one of these fields is wired
    ''' to it; assigning a new object to such a field detaches the handlers from the old object and
    ''' attaches them to the new one.
    ''' </summary>
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem19 As System.Windows.Forms.MenuItem
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem21 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents ContextMenu2 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem22 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem23 As System.Windows.Forms.MenuItem
    Friend WithEvents ButtonWriteTag As System.Windows.Forms.Button
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents TagPanel As System.Windows.Forms.Panel
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem25 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem24 As System.Windows.Forms.MenuItem
    Friend WithEvents organizebutton As System.Windows.Forms.ToolBarButton
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblInstruction As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' One ToolTip component serves any number of controls, each given its own text through
    ''' SetToolTip.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents MenuItem28 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem27 As System.Windows.Forms.MenuItem
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ViewButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents Lblduration As System.Windows.Forms.Label
    Friend WithEvents MenuItem26 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem30 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem29 As System.Windows.Forms.MenuItem
    Friend WithEvents ViewMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents Lblbitrate As System.Windows.Forms.Label
    Friend WithEvents ToolBarButton5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Lbllayer As System.Windows.Forms.Label
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton10 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Lblversion As System.Windows.Forms.Label
    Friend WithEvents ToolBarButton9 As System.Windows.Forms.ToolBarButton
    Friend WithEvents lblyear As System.Windows.Forms.Label
    Friend WithEvents Lblalbum As System.Windows.Forms.Label
    Friend WithEvents ToolBarButton8 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Lblartist As System.Windows.Forms.Label
    Friend WithEvents Lbltitle As System.Windows.Forms.Label
    Friend WithEvents ToolBarButton7 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Lblheader As System.Windows.Forms.Label
    Friend WithEvents MenuItem31 As System.Windows.Forms.MenuItem
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ContextMenu3 As System.Windows.Forms.ContextMenu
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents expandednodeslist As System.Windows.Forms.ListBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Lblcomment As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextYear As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents CatalogButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents SearchButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents Label20 As System.Windows.Forms.Label
    ''' <summary>
    ''' A ToolBar raises one ButtonClick event for all of its buttons and passes the pressed
    ''' ToolBarButton in e.Button, so the ToolBarButton fields have no click event of their own; a
    ''' handler tells the buttons apart by comparing e.Button with those fields.
    ''' </summary>
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents TextArtist As System.Windows.Forms.TextBox
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' MainMenu, ContextMenu and MenuItem are the classic menu classes: each MenuItem raises its
    ''' own Click, and a ContextMenu appears only on a control whose ContextMenu property refers to
    ''' it or when Show is called.
    ''' </summary>
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextTitle As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents TextComments As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ArtistBox As System.Windows.Forms.CheckBox
    Friend WithEvents AlbumBox As System.Windows.Forms.CheckBox
    Friend WithEvents YearBox As System.Windows.Forms.CheckBox
    Friend WithEvents GenreBox As System.Windows.Forms.CheckBox
    Friend WithEvents TextAlbum As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents MenuItem39 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem40 As System.Windows.Forms.MenuItem
    Friend WithEvents ImageList3 As System.Windows.Forms.ImageList
    Friend WithEvents MenuItem41 As System.Windows.Forms.MenuItem
    Friend WithEvents mediapanelartist As System.Windows.Forms.Label
    Friend WithEvents mediapanelyear As System.Windows.Forms.Label
    Friend WithEvents MenuItem32 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents mediapanelalbum As System.Windows.Forms.Label
    Friend WithEvents MenuItem38 As System.Windows.Forms.MenuItem
    Friend WithEvents ListView3 As System.Windows.Forms.ListView
    Friend WithEvents MenuItem35 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem37 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Panels are drawn only while the StatusBar's ShowPanels is True; otherwise the bar shows its
    ''' own Text instead.
    ''' </summary>
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents MenuItem36 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem34 As System.Windows.Forms.MenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents MenuItem33 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem20 As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' In the standard designer pattern this container collects components that have no parent
    ''' control, such as image lists and tooltips, so that disposing the form disposes them too.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

#End Region

    ''' <summary>
    ''' Single shared copy of the parsed tag; because it is a Structure, assigning it to another
    ''' variable copies all seven string references instead of sharing one record.
    ''' </summary>
    Private CurrentTag As TagInfo
    Private loopint As Integer
    Private filename As String
    ''' <summary>
    ''' The stream, reader and writer are held in fields, so only one file can be open through them
    ''' at a time, and whatever opens them leaves them open for later methods until they are closed;
    ''' opening a second file first would drop the only reference to the first stream.
    ''' </summary>
    Private fileinput As System.IO.FileStream
    Private binaryinput As System.IO.BinaryReader
    Private binaryoutput As System.IO.BinaryWriter
    Private verslayer As Integer
    Private bitrate As Integer
    Private currentdirectory As String
    ''' <summary>
    ''' Public so code outside the form can start, check or join it. Code running on this thread
    ''' must not touch the form's controls directly, because Windows Forms requires such calls to be
    ''' marshalled to the UI thread with Invoke or BeginInvoke.
    ''' </summary>
    Public DirectorysearchdriveThread As Thread
    Private tv1selnode As TreeNode
    Private beginnodename As String
    Private afternodename As String
    Private expandednode As System.Windows.Forms.TreeNode
    Private selnodeindex As Integer
    Private intWidth As Integer
    Private intheight As Integer
    Private folderimage As Image
    Private selectedfile As String
    Private lv3filetocopy As String
    Private lv3x As Integer
    Private lv3y As Integer
    Private myselecteditem As ListViewItem
    Private child As System.Windows.Forms.TreeNode
    ''' <summary>
    ''' Shell flag that answers Yes to All to any confirmation the operation would show, so it runs
    ''' without prompting.
    ''' </summary>
    Protected Const FOF_NOCONFIRMATION As Integer = &H10
    ''' <summary>
    ''' Operation code for wFunc that deletes the paths in pFrom; pTo is ignored for it.
    ''' </summary>
    Protected Const FO_DELETE As Integer = &H3

    ''' <summary>
    ''' Runs the copy, move, rename or delete described by the struct and returns zero on success
    ''' and nonzero otherwise. ByRef passes the struct's address so the shell can write
    ''' fAnyOperationsAborted back, and CharSet Unicode marshals its strings as UTF-16.
    ''' </summary>
    <DllImport("shell32.dll", SetLastError:=True, CharSet:=CharSet.Unicode, ExactSpelling:=True)> _
    Protected Shared Function SHFileOperation(ByRef lpFileOp As SHFILEOPSTRUCT) As Integer
    End Function
    ''' <summary>
    ''' Sends deleted items to the Recycle Bin where the volume supports it. Flags combine with Or:
    ''' FOF_ALLOWUNDO Or FOF_NOCONFIRMATION is &amp;H40 Or &amp;H10 = &amp;H50, a recycle without
    ''' prompts.
    ''' </summary>
    Protected Const FOF_ALLOWUNDO As Integer = &H40

    ''' <summary>
    ''' The shell's file operation block, laid out as shell32 reads it.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Protected Structure SHFILEOPSTRUCT
        ''' <summary>
        ''' Owner window for any dialog the shell shows; zero leaves those dialogs without an owner.
        ''' </summary>
        Public hWnd As Integer
        Public wFunc As Integer
        ''' <summary>
        ''' The shell reads this as a list of null-terminated paths ended by an extra null, and the
        ''' marshaller appends only one, so each path needs vbNullChar added: "a.mp3" &amp;
        ''' vbNullChar reaches the shell as a.mp3 followed by two nulls. Without that extra null the
        ''' shell keeps reading past the string.
        ''' </summary>
        Public pFrom As String
        Public pTo As String
        ''' <summary>
        ''' The native flags member is a 16-bit WORD, so Short keeps the following fields at their
        ''' native offsets; a value such as &amp;H50 fits easily.
        ''' </summary>
        Public fFlags As Short
        ''' <summary>
        ''' Output only: the shell sets it when the user cancels part of the operation, and it can
        ''' be read after the ByRef call returns.
        ''' </summary>
        Public fAnyOperationsAborted As Boolean
        ''' <summary>
        ''' Filled only when FOF_WANTMAPPINGHANDLE is set, a flag not among the constants here, so
        ''' it normally comes back zero.
        ''' </summary>
        Public hNameMappings As IntPtr
        ''' <summary>
        ''' Shown only with FOF_SIMPLEPROGRESS, which is also not among the constants here.
        ''' </summary>
        Public lpszProgressTitle As String
    End Structure

    ''' <summary>
    ''' The fields of an ID3v1 tag as read from the last 128 bytes of a file.
    ''' </summary>
    Private Structure TagInfo
        ''' <summary>
        ''' The members follow the order of the ID3v1 slots, which take 3, 30, 30, 30, 4, 30 and 1
        ''' bytes: 3 + 30 + 30 + 30 + 4 + 30 + 1 = 128.
        ''' </summary>
        Public Tag As String
        Public Songname As String
        Public artist As String
        Public album As String
        ''' <summary>
        ''' Kept as text, so a year made of blanks or non-digits is stored just as read; converting
        ''' it to a number needs a check first.
        ''' </summary>
        Public year As String
        Public comment As String
        ''' <summary>
        ''' Typed as String here, while the ID3v1 genre slot is a single byte.
        ''' </summary>
        Public genre As String
    End Structure

End Class
