<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.MenuItem15 = New System.Windows.Forms.MenuItem
        Me.MenuItem17 = New System.Windows.Forms.MenuItem
        Me.MenuItem19 = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem24 = New System.Windows.Forms.MenuItem
        Me.MenuItem21 = New System.Windows.Forms.MenuItem
        Me.MenuItem27 = New System.Windows.Forms.MenuItem
        Me.MenuItem28 = New System.Windows.Forms.MenuItem
        Me.MenuItem23 = New System.Windows.Forms.MenuItem
        Me.MenuItem20 = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItem32 = New System.Windows.Forms.MenuItem
        Me.MenuItem25 = New System.Windows.Forms.MenuItem
        Me.MenuItem18 = New System.Windows.Forms.MenuItem
        Me.MenuItem41 = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.MenuItem26 = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.MenuItem16 = New System.Windows.Forms.MenuItem
        Me.MenuItem40 = New System.Windows.Forms.MenuItem
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.MenuItem33 = New System.Windows.Forms.MenuItem
        Me.MenuItem34 = New System.Windows.Forms.MenuItem
        Me.MenuItem36 = New System.Windows.Forms.MenuItem
        Me.MenuItem22 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem37 = New System.Windows.Forms.MenuItem
        Me.MenuItem35 = New System.Windows.Forms.MenuItem
        Me.ContextMenu2 = New System.Windows.Forms.ContextMenu
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.ContextMenu3 = New System.Windows.Forms.ContextMenu
        Me.MenuItem38 = New System.Windows.Forms.MenuItem
        Me.MenuItem39 = New System.Windows.Forms.MenuItem
        Me.MenuItem31 = New System.Windows.Forms.MenuItem
        Me.ViewMenu = New System.Windows.Forms.ContextMenu
        Me.MenuItem29 = New System.Windows.Forms.MenuItem
        Me.MenuItem30 = New System.Windows.Forms.MenuItem
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.SearchButton = New System.Windows.Forms.ToolBarButton
        Me.CatalogButton = New System.Windows.Forms.ToolBarButton
        Me.organizebutton = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton4 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton5 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton6 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton7 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton8 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton9 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton10 = New System.Windows.Forms.ToolBarButton
        Me.ViewButton = New System.Windows.Forms.ToolBarButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList3 = New System.Windows.Forms.ImageList(Me.components)
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.ListView3 = New System.Windows.Forms.ListView
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ListView2 = New System.Windows.Forms.ListView
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.Button3 = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.lblInstruction = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.mediapanelalbum = New System.Windows.Forms.Label
        Me.mediapanelartist = New System.Windows.Forms.Label
        Me.mediapanelyear = New System.Windows.Forms.Label
        Me.TagPanel = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TextTitle = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.TextArtist = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.TextAlbum = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.TextYear = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.TextComments = New System.Windows.Forms.TextBox
        Me.ButtonWriteTag = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label9 = New System.Windows.Forms.Label
        Me.Lblversion = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Lbllayer = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Lblbitrate = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Lblduration = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Lbltitle = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Lblartist = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Lblalbum = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.lblyear = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Lblcomment = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Lblheader = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.ArtistBox = New System.Windows.Forms.CheckBox
        Me.AlbumBox = New System.Windows.Forms.CheckBox
        Me.YearBox = New System.Windows.Forms.CheckBox
        Me.GenreBox = New System.Windows.Forms.CheckBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.expandednodeslist = New System.Windows.Forms.ListBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.GroupBox1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TagPanel.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem5, Me.MenuItem8, Me.MenuItem11})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2, Me.MenuItem3, Me.MenuItem14, Me.MenuItem15, Me.MenuItem17, Me.MenuItem19, Me.MenuItem10})
        Me.MenuItem1.Text = "&File"
        Me.MenuItem2.Index = 0
        Me.MenuItem2.Text = "&New catalog..."
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "&Search drive..."
        Me.MenuItem14.Index = 2
        Me.MenuItem14.Text = "-"
        Me.MenuItem15.Index = 3
        Me.MenuItem15.Text = "&E-mail catalog listing..."
        Me.MenuItem17.Index = 4
        Me.MenuItem17.Text = "&Print catalog listing"
        Me.MenuItem19.Index = 5
        Me.MenuItem19.Text = "-"
        Me.MenuItem10.Index = 6
        Me.MenuItem10.Text = "E&xit"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 1
        Me.MenuItem5.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem6, Me.MenuItem24, Me.MenuItem21, Me.MenuItem27, Me.MenuItem28, Me.MenuItem23, Me.MenuItem20})
        Me.MenuItem5.Text = "&View"
        Me.MenuItem6.Checked = True
        Me.MenuItem6.Index = 0
        Me.MenuItem6.Text = "&Toolbar"
        Me.MenuItem24.Index = 1
        Me.MenuItem24.Text = "Tag &editor"
        Me.MenuItem21.Index = 2
        Me.MenuItem21.Text = "-"
        Me.MenuItem27.Index = 3
        Me.MenuItem27.Text = "&Details"
        Me.MenuItem28.Index = 4
        Me.MenuItem28.Text = "&Large icons"
        Me.MenuItem23.Index = 5
        Me.MenuItem23.Text = "-"
        Me.MenuItem20.Index = 6
        Me.MenuItem20.Text = "&Refresh"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 2
        Me.MenuItem8.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem7, Me.MenuItem32, Me.MenuItem25, Me.MenuItem18, Me.MenuItem41})
        Me.MenuItem8.Text = "&Tools"
        Me.MenuItem7.Index = 0
        Me.MenuItem7.Text = "&Reorganize mode"
        Me.MenuItem32.Enabled = False
        Me.MenuItem32.Index = 1
        Me.MenuItem32.Text = "&Album art view"
        Me.MenuItem25.Index = 2
        Me.MenuItem25.Text = "-"
        Me.MenuItem18.Index = 3
        Me.MenuItem18.Text = "&Print catalog listing"
        Me.MenuItem41.Enabled = False
        Me.MenuItem41.Index = 4
        Me.MenuItem41.Text = "&Windows Explorer"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 3
        Me.MenuItem11.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem9, Me.MenuItem26, Me.MenuItem12})
        Me.MenuItem11.Text = "&Help"
        Me.MenuItem9.Index = 0
        Me.MenuItem9.Text = "&Help"
        Me.MenuItem26.Index = 1
        Me.MenuItem26.Text = "-"
        Me.MenuItem12.Index = 2
        Me.MenuItem12.Text = "&About"
        Me.MenuItem16.Text = "MenuItem16"
        Me.MenuItem40.Text = "MenuItem40"
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem33, Me.MenuItem34, Me.MenuItem36, Me.MenuItem22, Me.MenuItem4, Me.MenuItem37, Me.MenuItem35})
        Me.MenuItem33.Index = 0
        Me.MenuItem33.Text = "&Add album art..."
        Me.MenuItem34.Index = 1
        Me.MenuItem34.Text = "D&elete album art"
        Me.MenuItem36.Index = 2
        Me.MenuItem36.Text = "-"
        Me.MenuItem22.Index = 3
        Me.MenuItem22.Text = "&Rename"
        Me.MenuItem4.Index = 4
        Me.MenuItem4.Text = "&Delete"
        Me.MenuItem37.Index = 5
        Me.MenuItem37.Text = "-"
        Me.MenuItem35.Index = 6
        Me.MenuItem35.Text = "Album art &view"
        '
        'ContextMenu2
        '
        Me.ContextMenu2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem13})
        Me.MenuItem13.Index = 0
        Me.MenuItem13.Text = "&Delete"
        '
        'ContextMenu3
        '
        Me.ContextMenu3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem38, Me.MenuItem39, Me.MenuItem31})
        Me.MenuItem38.Index = 0
        Me.MenuItem38.Text = "&Play"
        Me.MenuItem39.Index = 1
        Me.MenuItem39.Text = "-"
        Me.MenuItem31.Index = 2
        Me.MenuItem31.Text = "&Delete"
        '
        'ViewMenu
        '
        Me.ViewMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem29, Me.MenuItem30})
        Me.MenuItem29.Index = 0
        Me.MenuItem29.Text = "&Details"
        Me.MenuItem30.Index = 1
        Me.MenuItem30.Text = "&Large icons"
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.SearchButton, Me.CatalogButton, Me.organizebutton, Me.ToolBarButton1, Me.ToolBarButton2, Me.ToolBarButton3, Me.ToolBarButton4, Me.ToolBarButton5, Me.ToolBarButton6, Me.ToolBarButton7, Me.ToolBarButton8, Me.ToolBarButton9, Me.ToolBarButton10, Me.ViewButton})
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(912, 28)
        Me.ToolBar1.TabIndex = 0
        Me.ToolBar1.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        Me.SearchButton.Text = "Search"
        Me.SearchButton.ToolTipText = "Search a drive for MP3 files"
        Me.CatalogButton.Text = "New Catalog"
        Me.CatalogButton.ToolTipText = "Create a new catalog"
        Me.organizebutton.Text = "Reorganize"
        Me.organizebutton.ToolTipText = "Switch between catalog and reorganize mode"
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.ToolBarButton3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.ToolBarButton4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.ToolBarButton5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.ToolBarButton6.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.ToolBarButton7.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.ToolBarButton8.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.ToolBarButton9.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.ToolBarButton10.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.ViewButton.DropDownMenu = Me.ViewMenu
        Me.ViewButton.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.ViewButton.Text = "View"
        Me.ViewButton.Visible = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.Images.AddRange(New System.Drawing.Image() {New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16)})
        '
        'ImageList2
        '
        Me.ImageList2.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList2.Images.AddRange(New System.Drawing.Image() {New System.Drawing.Bitmap(16, 16)})
        '
        'ImageList3
        '
        Me.ImageList3.ImageSize = New System.Drawing.Size(64, 64)
        '
        'TreeView1
        '
        Me.TreeView1.AllowDrop = True
        Me.TreeView1.HideSelection = False
        Me.TreeView1.ImageList = Me.ImageList1
        Me.TreeView1.Location = New System.Drawing.Point(0, 28)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(307, 459)
        Me.TreeView1.TabIndex = 1
        '
        'ListView3
        '
        Me.ListView3.AllowDrop = True
        Me.ListView3.BackColor = System.Drawing.Color.DimGray
        Me.ListView3.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader9})
        Me.ListView3.ContextMenu = Me.ContextMenu1
        Me.ListView3.ForeColor = System.Drawing.Color.White
        Me.ListView3.LargeImageList = Me.ImageList3
        Me.ListView3.Location = New System.Drawing.Point(0, 28)
        Me.ListView3.MultiSelect = False
        Me.ListView3.Name = "ListView3"
        Me.ListView3.Size = New System.Drawing.Size(307, 456)
        Me.ListView3.TabIndex = 2
        Me.ListView3.Visible = False
        Me.ColumnHeader9.Text = "Album"
        Me.ColumnHeader9.Width = 300
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(309, 28)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(600, 304)
        Me.ListView1.TabIndex = 3
        Me.ListView1.View = System.Windows.Forms.View.Details
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 180
        Me.ColumnHeader2.Text = "Folder"
        Me.ColumnHeader2.Width = 180
        Me.ColumnHeader3.Text = "Full path"
        Me.ColumnHeader3.Width = 236
        '
        'ListView2
        '
        Me.ListView2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8})
        Me.ListView2.FullRowSelect = True
        Me.ListView2.LargeImageList = Me.ImageList2
        Me.ListView2.Location = New System.Drawing.Point(307, 28)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(605, 457)
        Me.ListView2.SmallImageList = Me.ImageList2
        Me.ListView2.TabIndex = 4
        Me.ListView2.View = System.Windows.Forms.View.Details
        Me.ListView2.Visible = False
        Me.ColumnHeader4.Text = "Name"
        Me.ColumnHeader4.Width = 180
        Me.ColumnHeader5.Text = "Bitrate"
        Me.ColumnHeader5.Width = 60
        Me.ColumnHeader6.Text = "Duration"
        Me.ColumnHeader6.Width = 60
        Me.ColumnHeader7.Text = "Artist"
        Me.ColumnHeader7.Width = 120
        Me.ColumnHeader8.Text = "Full path"
        Me.ColumnHeader8.Width = 180
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.Label2, Me.ProgressBar1, Me.Button3})
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Location = New System.Drawing.Point(309, 334)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(290, 150)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Search Info"
        Me.Label1.Location = New System.Drawing.Point(8, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(274, 16)
        Me.Label1.TabIndex = 0
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(274, 32)
        Me.Label2.TabIndex = 1
        Me.ProgressBar1.Location = New System.Drawing.Point(8, 80)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(274, 16)
        Me.ProgressBar1.TabIndex = 2
        Me.ProgressBar1.Visible = False
        Me.Button3.Location = New System.Drawing.Point(8, 108)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(100, 24)
        Me.Button3.TabIndex = 3
        Me.Button3.Text = "Stop search"
        Me.Button3.Visible = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabPage1, Me.TabPage2})
        Me.TabControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Location = New System.Drawing.Point(603, 334)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(306, 150)
        Me.TabControl1.TabIndex = 6
        Me.TabPage1.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblInstruction})
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Text = "Instructions"
        Me.lblInstruction.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblInstruction.Name = "lblInstruction"
        Me.lblInstruction.TabIndex = 0
        Me.lblInstruction.Text = "Search a drive for MP3 files, then drag the files found onto a catalog in the tree to move them there. Right-click the tree to rename or delete. Reorganize mode moves files between catalogs."
        Me.TabPage2.Controls.AddRange(New System.Windows.Forms.Control() {Me.TextBox1})
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Text = "Drop"
        Me.TextBox1.AllowDrop = True
        Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.PictureBox1, Me.mediapanelalbum, Me.mediapanelartist, Me.mediapanelyear})
        Me.Panel2.Location = New System.Drawing.Point(307, 281)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(604, 204)
        Me.Panel2.TabIndex = 7
        Me.Panel2.Visible = False
        Me.PictureBox1.Location = New System.Drawing.Point(4, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(194, 194)
        Me.PictureBox1.TabStop = False
        Me.mediapanelalbum.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.mediapanelalbum.Location = New System.Drawing.Point(210, 24)
        Me.mediapanelalbum.Name = "mediapanelalbum"
        Me.mediapanelalbum.Size = New System.Drawing.Size(380, 24)
        Me.mediapanelartist.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.mediapanelartist.Location = New System.Drawing.Point(210, 56)
        Me.mediapanelartist.Name = "mediapanelartist"
        Me.mediapanelartist.Size = New System.Drawing.Size(380, 20)
        Me.mediapanelyear.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.mediapanelyear.Location = New System.Drawing.Point(210, 84)
        Me.mediapanelyear.Name = "mediapanelyear"
        Me.mediapanelyear.Size = New System.Drawing.Size(380, 20)
        '
        'TagPanel
        '
        Me.TagPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TagPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox2, Me.Panel1, Me.GroupBox3, Me.Button2})
        Me.TagPanel.Location = New System.Drawing.Point(309, 143)
        Me.TagPanel.Name = "TagPanel"
        Me.TagPanel.Size = New System.Drawing.Size(600, 189)
        Me.TagPanel.TabIndex = 8
        Me.TagPanel.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label3, Me.TextTitle, Me.Label4, Me.TextArtist, Me.Label5, Me.TextAlbum, Me.Label6, Me.TextYear, Me.ButtonWriteTag, Me.Label7, Me.ComboBox1, Me.Label8, Me.TextComments})
        Me.GroupBox2.Location = New System.Drawing.Point(4, 2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(290, 180)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "ID3v1 tag"
        Me.Label3.Location = New System.Drawing.Point(8, 19)
        Me.Label3.Size = New System.Drawing.Size(60, 16)
        Me.Label3.Text = "Title"
        Me.TextTitle.Location = New System.Drawing.Point(70, 16)
        Me.TextTitle.MaxLength = 30
        Me.TextTitle.Size = New System.Drawing.Size(210, 20)
        Me.TextTitle.TabIndex = 0
        Me.Label4.Location = New System.Drawing.Point(8, 45)
        Me.Label4.Size = New System.Drawing.Size(60, 16)
        Me.Label4.Text = "Artist"
        Me.TextArtist.Location = New System.Drawing.Point(70, 42)
        Me.TextArtist.MaxLength = 30
        Me.TextArtist.Size = New System.Drawing.Size(210, 20)
        Me.TextArtist.TabIndex = 1
        Me.Label5.Location = New System.Drawing.Point(8, 71)
        Me.Label5.Size = New System.Drawing.Size(60, 16)
        Me.Label5.Text = "Album"
        Me.TextAlbum.Location = New System.Drawing.Point(70, 68)
        Me.TextAlbum.MaxLength = 30
        Me.TextAlbum.Size = New System.Drawing.Size(210, 20)
        Me.TextAlbum.TabIndex = 2
        Me.Label6.Location = New System.Drawing.Point(8, 97)
        Me.Label6.Size = New System.Drawing.Size(60, 16)
        Me.Label6.Text = "Year"
        Me.TextYear.Location = New System.Drawing.Point(70, 94)
        Me.TextYear.MaxLength = 4
        Me.TextYear.Size = New System.Drawing.Size(50, 20)
        Me.TextYear.TabIndex = 3
        Me.ButtonWriteTag.Enabled = False
        Me.ButtonWriteTag.Location = New System.Drawing.Point(180, 92)
        Me.ButtonWriteTag.Size = New System.Drawing.Size(100, 24)
        Me.ButtonWriteTag.TabIndex = 6
        Me.ButtonWriteTag.Text = "Write tag"
        Me.Label7.Location = New System.Drawing.Point(8, 123)
        Me.Label7.Size = New System.Drawing.Size(60, 16)
        Me.Label7.Text = "Genre"
        Me.ComboBox1.Items.AddRange(New Object() {"Blues", "Classic Rock", "Country", "Dance", "Disco", "Funk", "Grunge", "Hip-Hop", "Jazz", "Metal", "New Age", "Oldies", "Other", "Pop", "R&B", "Rap", "Reggae", "Rock", "Techno", "Industrial", "Alternative", "Ska", "Death Metal", "Pranks", "Soundtrack", "Euro-Techno", "Ambient", "Trip-Hop", "Vocal", "Jazz+Funk", "Fusion", "Trance", "Classical", "Instrumental", "Acid", "House", "Game", "Sound Clip", "Gospel", "Noise", "AlternRock", "Bass", "Soul", "Punk", "Space", "Meditative", "Instrumental Pop", "Instrumental Rock", "Ethnic", "Gothic", "Darkwave", "Techno-Industrial", "Electronic", "Pop-Folk", "Eurodance", "Dream", "Southern Rock", "Comedy", "Cult", "Gangsta", "Top 40", "Christian Rap", "Pop/Funk", "Jungle", "Native American", "Cabaret", "New Wave", "Psychadelic", "Rave", "Showtunes", "Trailer", "Lo-Fi", "Tribal", "Acid Punk", "Acid Jazz", "Polka", "Retro", "Musical", "Rock & Roll", "Hard Rock"})
        Me.ComboBox1.Location = New System.Drawing.Point(70, 120)
        Me.ComboBox1.MaxDropDownItems = 16
        Me.ComboBox1.Size = New System.Drawing.Size(150, 21)
        Me.ComboBox1.TabIndex = 4
        Me.Label8.Location = New System.Drawing.Point(8, 149)
        Me.Label8.Size = New System.Drawing.Size(60, 16)
        Me.Label8.Text = "Comments"
        Me.TextComments.Location = New System.Drawing.Point(70, 146)
        Me.TextComments.MaxLength = 30
        Me.TextComments.Size = New System.Drawing.Size(210, 20)
        Me.TextComments.TabIndex = 5
        '
        'Panel1
        '
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label9, Me.Lblversion, Me.Label10, Me.Lbllayer, Me.Label11, Me.Lblbitrate, Me.Label12, Me.Lblduration, Me.Label13, Me.Lbltitle, Me.Label14, Me.Lblartist, Me.Label15, Me.Lblalbum, Me.Label16, Me.lblyear, Me.Label20, Me.Lblcomment, Me.Label21, Me.Lblheader})
        Me.Panel1.Location = New System.Drawing.Point(298, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(180, 174)
        Me.Panel1.TabIndex = 1
        Me.Label9.Location = New System.Drawing.Point(0, 0)
        Me.Label9.Size = New System.Drawing.Size(58, 16)
        Me.Label9.Text = "Version:"
        Me.Lblversion.Location = New System.Drawing.Point(60, 0)
        Me.Lblversion.Size = New System.Drawing.Size(120, 16)
        Me.Label10.Location = New System.Drawing.Point(0, 17)
        Me.Label10.Size = New System.Drawing.Size(58, 16)
        Me.Label10.Text = "Layer:"
        Me.Lbllayer.Location = New System.Drawing.Point(60, 17)
        Me.Lbllayer.Size = New System.Drawing.Size(120, 16)
        Me.Label11.Location = New System.Drawing.Point(0, 34)
        Me.Label11.Size = New System.Drawing.Size(58, 16)
        Me.Label11.Text = "Kbps:"
        Me.Lblbitrate.Location = New System.Drawing.Point(60, 34)
        Me.Lblbitrate.Size = New System.Drawing.Size(120, 16)
        Me.Label12.Location = New System.Drawing.Point(0, 51)
        Me.Label12.Size = New System.Drawing.Size(58, 16)
        Me.Label12.Text = "Duration:"
        Me.Lblduration.Location = New System.Drawing.Point(60, 51)
        Me.Lblduration.Size = New System.Drawing.Size(120, 16)
        Me.Label13.Location = New System.Drawing.Point(0, 68)
        Me.Label13.Size = New System.Drawing.Size(58, 16)
        Me.Label13.Text = "Title:"
        Me.Lbltitle.Location = New System.Drawing.Point(60, 68)
        Me.Lbltitle.Size = New System.Drawing.Size(120, 16)
        Me.Label14.Location = New System.Drawing.Point(0, 85)
        Me.Label14.Size = New System.Drawing.Size(58, 16)
        Me.Label14.Text = "Artist:"
        Me.Lblartist.Location = New System.Drawing.Point(60, 85)
        Me.Lblartist.Size = New System.Drawing.Size(120, 16)
        Me.Label15.Location = New System.Drawing.Point(0, 102)
        Me.Label15.Size = New System.Drawing.Size(58, 16)
        Me.Label15.Text = "Album:"
        Me.Lblalbum.Location = New System.Drawing.Point(60, 102)
        Me.Lblalbum.Size = New System.Drawing.Size(120, 16)
        Me.Label16.Location = New System.Drawing.Point(0, 119)
        Me.Label16.Size = New System.Drawing.Size(58, 16)
        Me.Label16.Text = "Year:"
        Me.lblyear.Location = New System.Drawing.Point(60, 119)
        Me.lblyear.Size = New System.Drawing.Size(120, 16)
        Me.Label20.Location = New System.Drawing.Point(0, 136)
        Me.Label20.Size = New System.Drawing.Size(58, 16)
        Me.Label20.Text = "Comment:"
        Me.Lblcomment.Location = New System.Drawing.Point(60, 136)
        Me.Lblcomment.Size = New System.Drawing.Size(120, 16)
        Me.Label21.Location = New System.Drawing.Point(0, 153)
        Me.Label21.Size = New System.Drawing.Size(58, 16)
        Me.Label21.Text = "Header:"
        Me.Lblheader.Location = New System.Drawing.Point(60, 153)
        Me.Lblheader.Size = New System.Drawing.Size(120, 16)
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.AddRange(New System.Windows.Forms.Control() {Me.ArtistBox, Me.AlbumBox, Me.YearBox, Me.GenreBox, Me.Button1})
        Me.GroupBox3.Location = New System.Drawing.Point(482, 2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(112, 148)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Batch write"
        Me.ArtistBox.Location = New System.Drawing.Point(8, 18)
        Me.ArtistBox.Size = New System.Drawing.Size(96, 20)
        Me.ArtistBox.Text = "Artist"
        Me.AlbumBox.Location = New System.Drawing.Point(8, 40)
        Me.AlbumBox.Size = New System.Drawing.Size(96, 20)
        Me.AlbumBox.Text = "Album"
        Me.YearBox.Location = New System.Drawing.Point(8, 62)
        Me.YearBox.Size = New System.Drawing.Size(96, 20)
        Me.YearBox.Text = "Year"
        Me.GenreBox.Location = New System.Drawing.Point(8, 84)
        Me.GenreBox.Size = New System.Drawing.Size(96, 20)
        Me.GenreBox.Text = "Genre"
        Me.Button1.Enabled = False
        Me.Button1.Location = New System.Drawing.Point(8, 112)
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.Text = "Write to all"
        Me.ToolTip1.SetToolTip(Me.Button1, "Write the ticked fields to every selected file")
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(490, 156)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(104, 24)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "Close"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 487)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(912, 22)
        Me.StatusBar1.TabIndex = 9
        Me.StatusBarPanel1.Width = 150
        Me.StatusBarPanel2.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        '
        'expandednodeslist
        '
        Me.expandednodeslist.Location = New System.Drawing.Point(0, 0)
        Me.expandednodeslist.Name = "expandednodeslist"
        Me.expandednodeslist.Size = New System.Drawing.Size(10, 10)
        Me.expandednodeslist.Visible = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "Album art (*.jpg;*.bmp)|*.jpg;*.bmp"
        '
        'form1
        '
        Me.ClientSize = New System.Drawing.Size(912, 509)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.TagPanel, Me.Panel2, Me.ListView2, Me.ListView1, Me.GroupBox1, Me.TabControl1, Me.ListView3, Me.TreeView1, Me.ToolBar1, Me.StatusBar1, Me.expandednodeslist})
        Me.Menu = Me.MainMenu1
        Me.Name = "form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MP3 Catalogs"
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.TagPanel.ResumeLayout(False)
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
