Imports System.IO
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.Data.OleDb
Imports ZedGraph

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button5 = New System.Windows.Forms.Button
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.DataGrid1 = New System.Windows.Forms.DataGrid
        Me.ContextMenu2 = New System.Windows.Forms.ContextMenu
        Me.MenuItem32 = New System.Windows.Forms.MenuItem
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.DataGrid2 = New System.Windows.Forms.DataGrid
        Me.ContextMenu3 = New System.Windows.Forms.ContextMenu
        Me.MenuItem35 = New System.Windows.Forms.MenuItem
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.ZedGraph1 = New ZedGraph.ZedGraphControl
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.TabControl2 = New System.Windows.Forms.TabControl
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.DataGrid3 = New System.Windows.Forms.DataGrid
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.MenuItem29 = New System.Windows.Forms.MenuItem
        Me.TabPage8 = New System.Windows.Forms.TabPage
        Me.DataGrid6 = New System.Windows.Forms.DataGrid
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.DataGrid5 = New System.Windows.Forms.DataGrid
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.DataGrid4 = New System.Windows.Forms.DataGrid
        Me.TabPage10 = New System.Windows.Forms.TabPage
        Me.DataGrid8 = New System.Windows.Forms.DataGrid
        Me.TabPage11 = New System.Windows.Forms.TabPage
        Me.DataGrid9 = New System.Windows.Forms.DataGrid
        Me.TabPage9 = New System.Windows.Forms.TabPage
        Me.DataGrid7 = New System.Windows.Forms.DataGrid
        Me.cmNewTable = New System.Windows.Forms.ContextMenu
        Me.MenuItem39 = New System.Windows.Forms.MenuItem
        Me.MenuItem40 = New System.Windows.Forms.MenuItem
        Me.MenuItem41 = New System.Windows.Forms.MenuItem
        Me.MenuItem47 = New System.Windows.Forms.MenuItem
        Me.MenuItem42 = New System.Windows.Forms.MenuItem
        Me.MenuItem43 = New System.Windows.Forms.MenuItem
        Me.MenuItem44 = New System.Windows.Forms.MenuItem
        Me.MenuItem46 = New System.Windows.Forms.MenuItem
        Me.MenuItem45 = New System.Windows.Forms.MenuItem
        Me.MenuItem48 = New System.Windows.Forms.MenuItem
        Me.MenuItem49 = New System.Windows.Forms.MenuItem
        Me.TabPage12 = New System.Windows.Forms.TabPage
        Me.Label4 = New System.Windows.Forms.Label
        Me.DataGrid10 = New System.Windows.Forms.DataGrid
        Me.Label3 = New System.Windows.Forms.Label
        Me.Button20 = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button18 = New System.Windows.Forms.Button
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.ZedGraphControl1 = New ZedGraph.ZedGraphControl
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Button13 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button9 = New System.Windows.Forms.Button
        Me.Button8 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Button12 = New System.Windows.Forms.Button
        Me.Button11 = New System.Windows.Forms.Button
        Me.Button10 = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Button17 = New System.Windows.Forms.Button
        Me.Button16 = New System.Windows.Forms.Button
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.Button14 = New System.Windows.Forms.Button
        Me.Button15 = New System.Windows.Forms.Button
        Me.Button19 = New System.Windows.Forms.Button
        Me.Button21 = New System.Windows.Forms.Button
        Me.Button22 = New System.Windows.Forms.Button
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem22 = New System.Windows.Forms.MenuItem
        Me.MenuItem54 = New System.Windows.Forms.MenuItem
        Me.MenuItem52 = New System.Windows.Forms.MenuItem
        Me.MenuItem53 = New System.Windows.Forms.MenuItem
        Me.MenuItem23 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.MenuItem15 = New System.Windows.Forms.MenuItem
        Me.MenuItem55 = New System.Windows.Forms.MenuItem
        Me.MenuItem16 = New System.Windows.Forms.MenuItem
        Me.MenuItem17 = New System.Windows.Forms.MenuItem
        Me.MenuItem18 = New System.Windows.Forms.MenuItem
        Me.MenuItem30 = New System.Windows.Forms.MenuItem
        Me.MenuItem31 = New System.Windows.Forms.MenuItem
        Me.MenuItem19 = New System.Windows.Forms.MenuItem
        Me.MenuItem20 = New System.Windows.Forms.MenuItem
        Me.MenuItem21 = New System.Windows.Forms.MenuItem
        Me.MenuItem28 = New System.Windows.Forms.MenuItem
        Me.MenuItem24 = New System.Windows.Forms.MenuItem
        Me.MenuItem25 = New System.Windows.Forms.MenuItem
        Me.MenuItem26 = New System.Windows.Forms.MenuItem
        Me.MenuItem27 = New System.Windows.Forms.MenuItem
        Me.MenuItem33 = New System.Windows.Forms.MenuItem
        Me.MenuItem34 = New System.Windows.Forms.MenuItem
        Me.MenuItem37 = New System.Windows.Forms.MenuItem
        Me.MenuItem38 = New System.Windows.Forms.MenuItem
        Me.MenuItem36 = New System.Windows.Forms.MenuItem
        Me.MenuItem50 = New System.Windows.Forms.MenuItem
        Me.MenuItem51 = New System.Windows.Forms.MenuItem
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.Button23 = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        CType(Me.DataGrid3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage8.SuspendLayout()
        CType(Me.DataGrid6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage7.SuspendLayout()
        CType(Me.DataGrid5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage6.SuspendLayout()
        CType(Me.DataGrid4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage10.SuspendLayout()
        CType(Me.DataGrid8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage11.SuspendLayout()
        CType(Me.DataGrid9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage9.SuspendLayout()
        CType(Me.DataGrid7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage12.SuspendLayout()
        CType(Me.DataGrid10, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(234, 210)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(290, 40)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Loading data to grid, Please wait..."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label1.Visible = False
        '
        'Button5
        '
        Me.Button5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button5.Location = New System.Drawing.Point(4, 416)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(16, 68)
        Me.Button5.TabIndex = 6
        Me.Button5.Text = "VE"
        Me.Button5.Visible = False
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage12)
        Me.TabControl1.HotTrack = True
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(744, 400)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl1.TabIndex = 63
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.DataGrid1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(736, 374)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Scan Data"
        '
        'DataGrid1
        '
        Me.DataGrid1.AlternatingBackColor = System.Drawing.Color.WhiteSmoke
        Me.DataGrid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGrid1.BackColor = System.Drawing.Color.Gainsboro
        Me.DataGrid1.BackgroundColor = System.Drawing.Color.DarkGray
        Me.DataGrid1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DataGrid1.CaptionBackColor = System.Drawing.Color.DarkKhaki
        Me.DataGrid1.CaptionFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.DataGrid1.CaptionForeColor = System.Drawing.Color.Black
        Me.DataGrid1.ContextMenu = Me.ContextMenu2
        Me.DataGrid1.DataMember = ""
        Me.DataGrid1.FlatMode = True
        Me.DataGrid1.Font = New System.Drawing.Font("Times New Roman", 9.0!)
        Me.DataGrid1.ForeColor = System.Drawing.Color.Black
        Me.DataGrid1.GridLineColor = System.Drawing.Color.Silver
        Me.DataGrid1.HeaderBackColor = System.Drawing.Color.Black
        Me.DataGrid1.HeaderFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.DataGrid1.HeaderForeColor = System.Drawing.Color.White
        Me.DataGrid1.LinkColor = System.Drawing.Color.DarkSlateBlue
        Me.DataGrid1.Location = New System.Drawing.Point(0, 0)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.ParentRowsBackColor = System.Drawing.Color.LightGray
        Me.DataGrid1.ParentRowsForeColor = System.Drawing.Color.Black
        Me.DataGrid1.PreferredColumnWidth = 50
        Me.DataGrid1.ReadOnly = True
        Me.DataGrid1.SelectionBackColor = System.Drawing.Color.Firebrick
        Me.DataGrid1.SelectionForeColor = System.Drawing.Color.White
        Me.DataGrid1.Size = New System.Drawing.Size(736, 376)
        Me.DataGrid1.TabIndex = 4
        '
        'ContextMenu2
        '
        Me.ContextMenu2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem32})
        '
        'MenuItem32
        '
        Me.MenuItem32.Index = 0
        Me.MenuItem32.Text = "Save Selected"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.DataGrid2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(736, 374)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Edit Grid"
        '
        'DataGrid2
        '
        Me.DataGrid2.AlternatingBackColor = System.Drawing.Color.WhiteSmoke
        Me.DataGrid2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGrid2.BackColor = System.Drawing.Color.Gainsboro
        Me.DataGrid2.BackgroundColor = System.Drawing.Color.DarkGray
        Me.DataGrid2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DataGrid2.CaptionBackColor = System.Drawing.Color.DarkKhaki
        Me.DataGrid2.CaptionFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.DataGrid2.CaptionForeColor = System.Drawing.Color.Black
        Me.DataGrid2.ContextMenu = Me.ContextMenu3
        Me.DataGrid2.DataMember = ""
        Me.DataGrid2.FlatMode = True
        Me.DataGrid2.Font = New System.Drawing.Font("Times New Roman", 9.0!)
        Me.DataGrid2.ForeColor = System.Drawing.Color.Black
        Me.DataGrid2.GridLineColor = System.Drawing.Color.Silver
        Me.DataGrid2.HeaderBackColor = System.Drawing.Color.Black
        Me.DataGrid2.HeaderFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.DataGrid2.HeaderForeColor = System.Drawing.Color.White
        Me.DataGrid2.LinkColor = System.Drawing.Color.DarkSlateBlue
        Me.DataGrid2.Location = New System.Drawing.Point(0, 0)
        Me.DataGrid2.Name = "DataGrid2"
        Me.DataGrid2.ParentRowsBackColor = System.Drawing.Color.LightGray
        Me.DataGrid2.ParentRowsForeColor = System.Drawing.Color.Black
        Me.DataGrid2.PreferredColumnWidth = 50
        Me.DataGrid2.ReadOnly = True
        Me.DataGrid2.SelectionBackColor = System.Drawing.Color.Firebrick
        Me.DataGrid2.SelectionForeColor = System.Drawing.Color.White
        Me.DataGrid2.Size = New System.Drawing.Size(736, 376)
        Me.DataGrid2.TabIndex = 63
        '
        'ContextMenu3
        '
        Me.ContextMenu3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem35})
        '
        'MenuItem35
        '
        Me.MenuItem35.Index = 0
        Me.MenuItem35.Text = "Save Selected"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.ZedGraph1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(736, 374)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Chart"
        '
        'ZedGraph1
        '
        Me.ZedGraph1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ZedGraph1.AutoScroll = True
        Me.ZedGraph1.IsEnableHPan = True
        Me.ZedGraph1.IsEnableVPan = True
        Me.ZedGraph1.IsEnableZoom = True
        Me.ZedGraph1.IsScrollY2 = True
        Me.ZedGraph1.IsShowContextMenu = True
        Me.ZedGraph1.IsShowHScrollBar = False
        Me.ZedGraph1.IsShowPointValues = True
        Me.ZedGraph1.IsShowVScrollBar = False
        Me.ZedGraph1.IsZoomOnMouseCenter = False
        Me.ZedGraph1.Location = New System.Drawing.Point(0, -1)
        Me.ZedGraph1.Name = "ZedGraph1"
        Me.ZedGraph1.PanButtons = System.Windows.Forms.MouseButtons.Left
        Me.ZedGraph1.PanButtons2 = System.Windows.Forms.MouseButtons.Middle
        Me.ZedGraph1.PanModifierKeys2 = CType(0, System.Windows.Forms.Keys)
        Me.ZedGraph1.PointDateFormat = "g"
        Me.ZedGraph1.PointValueFormat = "G"
        Me.ZedGraph1.ScrollMaxX = 0
        Me.ZedGraph1.ScrollMaxY = 0
        Me.ZedGraph1.ScrollMaxY2 = 0
        Me.ZedGraph1.ScrollMinX = 0
        Me.ZedGraph1.ScrollMinY = 0
        Me.ZedGraph1.ScrollMinY2 = 0
        Me.ZedGraph1.Size = New System.Drawing.Size(736, 376)
        Me.ZedGraph1.TabIndex = 62
        Me.ZedGraph1.ZoomButtons = System.Windows.Forms.MouseButtons.Left
        Me.ZedGraph1.ZoomButtons2 = System.Windows.Forms.MouseButtons.None
        Me.ZedGraph1.ZoomModifierKeys = CType(0, System.Windows.Forms.Keys)
        Me.ZedGraph1.ZoomModifierKeys2 = CType(0, System.Windows.Forms.Keys)
        Me.ZedGraph1.ZoomStepFraction = 0.1
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.TabControl2)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(736, 374)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Timing"
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage5)
        Me.TabControl2.Controls.Add(Me.TabPage8)
        Me.TabControl2.Controls.Add(Me.TabPage7)
        Me.TabControl2.Controls.Add(Me.TabPage6)
        Me.TabControl2.Controls.Add(Me.TabPage10)
        Me.TabControl2.Controls.Add(Me.TabPage11)
        Me.TabControl2.Controls.Add(Me.TabPage9)
        Me.TabControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl2.HotTrack = True
        Me.TabControl2.Location = New System.Drawing.Point(0, 0)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(736, 374)
        Me.TabControl2.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl2.TabIndex = 0
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.DataGrid3)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(728, 348)
        Me.TabPage5.TabIndex = 0
        Me.TabPage5.Text = "Timing Table"
        '
        'DataGrid3
        '
        Me.DataGrid3.AllowSorting = False
        Me.DataGrid3.AlternatingBackColor = System.Drawing.Color.LightGray
        Me.DataGrid3.BackColor = System.Drawing.Color.Gainsboro
        Me.DataGrid3.BackgroundColor = System.Drawing.Color.Silver
        Me.DataGrid3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGrid3.CaptionBackColor = System.Drawing.Color.LightSteelBlue
        Me.DataGrid3.CaptionForeColor = System.Drawing.Color.MidnightBlue
        Me.DataGrid3.ContextMenu = Me.ContextMenu1
        Me.DataGrid3.DataMember = ""
        Me.DataGrid3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid3.FlatMode = True
        Me.DataGrid3.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.DataGrid3.ForeColor = System.Drawing.Color.Black
        Me.DataGrid3.GridLineColor = System.Drawing.Color.DimGray
        Me.DataGrid3.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.DataGrid3.HeaderBackColor = System.Drawing.Color.MidnightBlue
        Me.DataGrid3.HeaderFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.DataGrid3.HeaderForeColor = System.Drawing.Color.White
        Me.DataGrid3.LinkColor = System.Drawing.Color.MidnightBlue
        Me.DataGrid3.Location = New System.Drawing.Point(0, 0)
        Me.DataGrid3.Name = "DataGrid3"
        Me.DataGrid3.ParentRowsBackColor = System.Drawing.Color.DarkGray
        Me.DataGrid3.ParentRowsForeColor = System.Drawing.Color.Black
        Me.DataGrid3.PreferredColumnWidth = 80
        Me.DataGrid3.ReadOnly = True
        Me.DataGrid3.RowHeaderWidth = 90
        Me.DataGrid3.SelectionBackColor = System.Drawing.Color.CadetBlue
        Me.DataGrid3.SelectionForeColor = System.Drawing.Color.White
        Me.DataGrid3.Size = New System.Drawing.Size(728, 348)
        Me.DataGrid3.TabIndex = 0
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem29})
        '
        'MenuItem29
        '
        Me.MenuItem29.Index = 0
        Me.MenuItem29.Text = "Export Table"
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.DataGrid6)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Size = New System.Drawing.Size(728, 348)
        Me.TabPage8.TabIndex = 3
        Me.TabPage8.Text = "Ave Spark per Cell"
        '
        'DataGrid6
        '
        Me.DataGrid6.AllowSorting = False
        Me.DataGrid6.AlternatingBackColor = System.Drawing.Color.LightGray
        Me.DataGrid6.BackColor = System.Drawing.Color.Gainsboro
        Me.DataGrid6.BackgroundColor = System.Drawing.Color.Silver
        Me.DataGrid6.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGrid6.CaptionBackColor = System.Drawing.Color.LightSteelBlue
        Me.DataGrid6.CaptionForeColor = System.Drawing.Color.MidnightBlue
        Me.DataGrid6.ContextMenu = Me.ContextMenu1
        Me.DataGrid6.DataMember = ""
        Me.DataGrid6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid6.FlatMode = True
        Me.DataGrid6.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.DataGrid6.ForeColor = System.Drawing.Color.Black
        Me.DataGrid6.GridLineColor = System.Drawing.Color.DimGray
        Me.DataGrid6.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.DataGrid6.HeaderBackColor = System.Drawing.Color.MidnightBlue
        Me.DataGrid6.HeaderFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.DataGrid6.HeaderForeColor = System.Drawing.Color.White
        Me.DataGrid6.LinkColor = System.Drawing.Color.MidnightBlue
        Me.DataGrid6.Location = New System.Drawing.Point(0, 0)
        Me.DataGrid6.Name = "DataGrid6"
        Me.DataGrid6.ParentRowsBackColor = System.Drawing.Color.DarkGray
        Me.DataGrid6.ParentRowsForeColor = System.Drawing.Color.Black
        Me.DataGrid6.RowHeaderWidth = 90
        Me.DataGrid6.SelectionBackColor = System.Drawing.Color.CadetBlue
        Me.DataGrid6.SelectionForeColor = System.Drawing.Color.White
        Me.DataGrid6.Size = New System.Drawing.Size(728, 348)
        Me.DataGrid6.TabIndex = 0
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.DataGrid5)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(728, 348)
        Me.TabPage7.TabIndex = 2
        Me.TabPage7.Text = "MAX KR Per Cell"
        '
        'DataGrid5
        '
        Me.DataGrid5.AllowSorting = False
        Me.DataGrid5.AlternatingBackColor = System.Drawing.Color.LightGray
        Me.DataGrid5.BackColor = System.Drawing.Color.Gainsboro
        Me.DataGrid5.BackgroundColor = System.Drawing.Color.Silver
        Me.DataGrid5.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGrid5.CaptionBackColor = System.Drawing.Color.LightSteelBlue
        Me.DataGrid5.CaptionForeColor = System.Drawing.Color.MidnightBlue
        Me.DataGrid5.ContextMenu = Me.ContextMenu1
        Me.DataGrid5.DataMember = ""
        Me.DataGrid5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid5.FlatMode = True
        Me.DataGrid5.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.DataGrid5.ForeColor = System.Drawing.Color.Black
        Me.DataGrid5.GridLineColor = System.Drawing.Color.DimGray
        Me.DataGrid5.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.DataGrid5.HeaderBackColor = System.Drawing.Color.MidnightBlue
        Me.DataGrid5.HeaderFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.DataGrid5.HeaderForeColor = System.Drawing.Color.White
        Me.DataGrid5.LinkColor = System.Drawing.Color.MidnightBlue
        Me.DataGrid5.Location = New System.Drawing.Point(0, 0)
        Me.DataGrid5.Name = "DataGrid5"
        Me.DataGrid5.ParentRowsBackColor = System.Drawing.Color.DarkGray
        Me.DataGrid5.ParentRowsForeColor = System.Drawing.Color.Black
        Me.DataGrid5.RowHeaderWidth = 90
        Me.DataGrid5.SelectionBackColor = System.Drawing.Color.CadetBlue
        Me.DataGrid5.SelectionForeColor = System.Drawing.Color.White
        Me.DataGrid5.Size = New System.Drawing.Size(728, 348)
        Me.DataGrid5.TabIndex = 0
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.DataGrid4)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(728, 348)
        Me.TabPage6.TabIndex = 1
        Me.TabPage6.Text = "Ave KR Per Cell"
        '
        'DataGrid4
        '
        Me.DataGrid4.AllowSorting = False
        Me.DataGrid4.AlternatingBackColor = System.Drawing.Color.LightGray
        Me.DataGrid4.BackColor = System.Drawing.Color.Gainsboro
        Me.DataGrid4.BackgroundColor = System.Drawing.Color.Silver
        Me.DataGrid4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGrid4.CaptionBackColor = System.Drawing.Color.LightSteelBlue
        Me.DataGrid4.CaptionForeColor = System.Drawing.Color.MidnightBlue
        Me.DataGrid4.ContextMenu = Me.ContextMenu1
        Me.DataGrid4.DataMember = ""
        Me.DataGrid4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid4.FlatMode = True
        Me.DataGrid4.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.DataGrid4.ForeColor = System.Drawing.Color.Black
        Me.DataGrid4.GridLineColor = System.Drawing.Color.DimGray
        Me.DataGrid4.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.DataGrid4.HeaderBackColor = System.Drawing.Color.MidnightBlue
        Me.DataGrid4.HeaderFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.DataGrid4.HeaderForeColor = System.Drawing.Color.White
        Me.DataGrid4.LinkColor = System.Drawing.Color.MidnightBlue
        Me.DataGrid4.Location = New System.Drawing.Point(0, 0)
        Me.DataGrid4.Name = "DataGrid4"
        Me.DataGrid4.ParentRowsBackColor = System.Drawing.Color.DarkGray
        Me.DataGrid4.ParentRowsForeColor = System.Drawing.Color.Black
        Me.DataGrid4.RowHeaderWidth = 90
        Me.DataGrid4.SelectionBackColor = System.Drawing.Color.CadetBlue
        Me.DataGrid4.SelectionForeColor = System.Drawing.Color.White
        Me.DataGrid4.Size = New System.Drawing.Size(728, 348)
        Me.DataGrid4.TabIndex = 0
        '
        'TabPage10
        '
        Me.TabPage10.Controls.Add(Me.DataGrid8)
        Me.TabPage10.Location = New System.Drawing.Point(4, 22)
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.Size = New System.Drawing.Size(728, 348)
        Me.TabPage10.TabIndex = 5
        Me.TabPage10.Text = "Custom Tab 1"
        '
        'DataGrid8
        '
        Me.DataGrid8.AllowSorting = False
        Me.DataGrid8.AlternatingBackColor = System.Drawing.Color.LightGray
        Me.DataGrid8.BackColor = System.Drawing.Color.Gainsboro
        Me.DataGrid8.BackgroundColor = System.Drawing.Color.Silver
        Me.DataGrid8.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGrid8.CaptionBackColor = System.Drawing.Color.LightSteelBlue
        Me.DataGrid8.CaptionForeColor = System.Drawing.Color.MidnightBlue
        Me.DataGrid8.ContextMenu = Me.ContextMenu1
        Me.DataGrid8.DataMember = ""
        Me.DataGrid8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid8.FlatMode = True
        Me.DataGrid8.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.DataGrid8.ForeColor = System.Drawing.Color.Black
        Me.DataGrid8.GridLineColor = System.Drawing.Color.DimGray
        Me.DataGrid8.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.DataGrid8.HeaderBackColor = System.Drawing.Color.MidnightBlue
        Me.DataGrid8.HeaderFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.DataGrid8.HeaderForeColor = System.Drawing.Color.White
        Me.DataGrid8.LinkColor = System.Drawing.Color.MidnightBlue
        Me.DataGrid8.Location = New System.Drawing.Point(0, 0)
        Me.DataGrid8.Name = "DataGrid8"
        Me.DataGrid8.ParentRowsBackColor = System.Drawing.Color.DarkGray
        Me.DataGrid8.ParentRowsForeColor = System.Drawing.Color.Black
        Me.DataGrid8.RowHeaderWidth = 90
        Me.DataGrid8.SelectionBackColor = System.Drawing.Color.CadetBlue
        Me.DataGrid8.SelectionForeColor = System.Drawing.Color.White
        Me.DataGrid8.Size = New System.Drawing.Size(728, 348)
        Me.DataGrid8.TabIndex = 1
        '
        'TabPage11
        '
        Me.TabPage11.Controls.Add(Me.DataGrid9)
        Me.TabPage11.Location = New System.Drawing.Point(4, 22)
        Me.TabPage11.Name = "TabPage11"
        Me.TabPage11.Size = New System.Drawing.Size(728, 348)
        Me.TabPage11.TabIndex = 6
        Me.TabPage11.Text = "Custom Tab 2"
        '
        'DataGrid9
        '
        Me.DataGrid9.AllowSorting = False
        Me.DataGrid9.AlternatingBackColor = System.Drawing.Color.LightGray
        Me.DataGrid9.BackColor = System.Drawing.Color.Gainsboro
        Me.DataGrid9.BackgroundColor = System.Drawing.Color.Silver
        Me.DataGrid9.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGrid9.CaptionBackColor = System.Drawing.Color.LightSteelBlue
        Me.DataGrid9.CaptionForeColor = System.Drawing.Color.MidnightBlue
        Me.DataGrid9.ContextMenu = Me.ContextMenu1
        Me.DataGrid9.DataMember = ""
        Me.DataGrid9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid9.FlatMode = True
        Me.DataGrid9.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.DataGrid9.ForeColor = System.Drawing.Color.Black
        Me.DataGrid9.GridLineColor = System.Drawing.Color.DimGray
        Me.DataGrid9.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.DataGrid9.HeaderBackColor = System.Drawing.Color.MidnightBlue
        Me.DataGrid9.HeaderFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.DataGrid9.HeaderForeColor = System.Drawing.Color.White
        Me.DataGrid9.LinkColor = System.Drawing.Color.MidnightBlue
        Me.DataGrid9.Location = New System.Drawing.Point(0, 0)
        Me.DataGrid9.Name = "DataGrid9"
        Me.DataGrid9.ParentRowsBackColor = System.Drawing.Color.DarkGray
        Me.DataGrid9.ParentRowsForeColor = System.Drawing.Color.Black
        Me.DataGrid9.RowHeaderWidth = 90
        Me.DataGrid9.SelectionBackColor = System.Drawing.Color.CadetBlue
        Me.DataGrid9.SelectionForeColor = System.Drawing.Color.White
        Me.DataGrid9.Size = New System.Drawing.Size(728, 348)
        Me.DataGrid9.TabIndex = 1
        '
        'TabPage9
        '
        Me.TabPage9.Controls.Add(Me.DataGrid7)
        Me.TabPage9.Location = New System.Drawing.Point(4, 22)
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.Size = New System.Drawing.Size(728, 348)
        Me.TabPage9.TabIndex = 4
        Me.TabPage9.Text = "New Table"
        '
        'DataGrid7
        '
        Me.DataGrid7.AllowSorting = False
        Me.DataGrid7.AlternatingBackColor = System.Drawing.Color.LightGray
        Me.DataGrid7.BackColor = System.Drawing.Color.Gainsboro
        Me.DataGrid7.BackgroundColor = System.Drawing.Color.Silver
        Me.DataGrid7.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGrid7.CaptionBackColor = System.Drawing.Color.LightSteelBlue
        Me.DataGrid7.CaptionForeColor = System.Drawing.Color.MidnightBlue
        Me.DataGrid7.ContextMenu = Me.cmNewTable
        Me.DataGrid7.DataMember = ""
        Me.DataGrid7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid7.FlatMode = True
        Me.DataGrid7.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.DataGrid7.ForeColor = System.Drawing.Color.Black
        Me.DataGrid7.GridLineColor = System.Drawing.Color.DimGray
        Me.DataGrid7.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.DataGrid7.HeaderBackColor = System.Drawing.Color.MidnightBlue
        Me.DataGrid7.HeaderFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.DataGrid7.HeaderForeColor = System.Drawing.Color.White
        Me.DataGrid7.LinkColor = System.Drawing.Color.MidnightBlue
        Me.DataGrid7.Location = New System.Drawing.Point(0, 0)
        Me.DataGrid7.Name = "DataGrid7"
        Me.DataGrid7.ParentRowsBackColor = System.Drawing.Color.DarkGray
        Me.DataGrid7.ParentRowsForeColor = System.Drawing.Color.Black
        Me.DataGrid7.RowHeaderWidth = 90
        Me.DataGrid7.SelectionBackColor = System.Drawing.Color.CadetBlue
        Me.DataGrid7.SelectionForeColor = System.Drawing.Color.White
        Me.DataGrid7.Size = New System.Drawing.Size(728, 348)
        Me.DataGrid7.TabIndex = 1
        '
        'cmNewTable
        '
        Me.cmNewTable.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem39, Me.MenuItem40, Me.MenuItem41, Me.MenuItem47, Me.MenuItem42, Me.MenuItem43, Me.MenuItem44, Me.MenuItem46, Me.MenuItem45, Me.MenuItem48, Me.MenuItem49})
        '
        'MenuItem39
        '
        Me.MenuItem39.Index = 0
        Me.MenuItem39.Text = "Export Grid"
        '
        'MenuItem40
        '
        Me.MenuItem40.Index = 1
        Me.MenuItem40.Text = "-"
        '
        'MenuItem41
        '
        Me.MenuItem41.Index = 2
        Me.MenuItem41.Text = "Increase by 1"
        '
        'MenuItem47
        '
        Me.MenuItem47.Index = 3
        Me.MenuItem47.Text = "Increase by 2 "
        '
        'MenuItem42
        '
        Me.MenuItem42.Index = 4
        Me.MenuItem42.Text = "Increase by 3"
        '
        'MenuItem43
        '
        Me.MenuItem43.Index = 5
        Me.MenuItem43.Text = "-"
        '
        'MenuItem44
        '
        Me.MenuItem44.Index = 6
        Me.MenuItem44.Text = "Decrease by 1"
        '
        'MenuItem46
        '
        Me.MenuItem46.Index = 7
        Me.MenuItem46.Text = "Decrease by 2"
        '
        'MenuItem45
        '
        Me.MenuItem45.Index = 8
        Me.MenuItem45.Text = "Decrease by 3"
        '
        'MenuItem48
        '
        Me.MenuItem48.Index = 9
        Me.MenuItem48.Text = "-"
        Me.MenuItem48.Visible = False
        '
        'MenuItem49
        '
        Me.MenuItem49.Index = 10
        Me.MenuItem49.Text = "Special Adjustment"
        Me.MenuItem49.Visible = False
        '
        'TabPage12
        '
        Me.TabPage12.Controls.Add(Me.Label4)
        Me.TabPage12.Controls.Add(Me.DataGrid10)
        Me.TabPage12.Controls.Add(Me.Label3)
        Me.TabPage12.Controls.Add(Me.Button20)
        Me.TabPage12.Controls.Add(Me.TextBox1)
        Me.TabPage12.Controls.Add(Me.Label2)
        Me.TabPage12.Controls.Add(Me.Button18)
        Me.TabPage12.Controls.Add(Me.ListBox1)
        Me.TabPage12.Location = New System.Drawing.Point(4, 22)
        Me.TabPage12.Name = "TabPage12"
        Me.TabPage12.Size = New System.Drawing.Size(736, 374)
        Me.TabPage12.TabIndex = 4
        Me.TabPage12.Text = "Additional Stuff"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 236)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 16)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Table Description"
        '
        'DataGrid10
        '
        Me.DataGrid10.AllowSorting = False
        Me.DataGrid10.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGrid10.DataMember = ""
        Me.DataGrid10.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid10.Location = New System.Drawing.Point(244, 28)
        Me.DataGrid10.Name = "DataGrid10"
        Me.DataGrid10.Size = New System.Drawing.Size(484, 336)
        Me.DataGrid10.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(244, 12)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(484, 16)
        Me.Label3.TabIndex = 6
        '
        'Button20
        '
        Me.Button20.Enabled = False
        Me.Button20.Location = New System.Drawing.Point(8, 344)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(92, 23)
        Me.Button20.TabIndex = 5
        Me.Button20.Text = "Reload Values"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(12, 252)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(212, 84)
        Me.TextBox1.TabIndex = 4
        Me.TextBox1.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Tables"
        '
        'Button18
        '
        Me.Button18.Enabled = False
        Me.Button18.Location = New System.Drawing.Point(128, 344)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(92, 23)
        Me.Button18.TabIndex = 2
        Me.Button18.Text = "Save Table"
        '
        'ListBox1
        '
        Me.ListBox1.Enabled = False
        Me.ListBox1.Location = New System.Drawing.Point(12, 28)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(216, 199)
        Me.ListBox1.TabIndex = 1
        '
        'ZedGraphControl1
        '
        Me.ZedGraphControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ZedGraphControl1.AutoScroll = True
        Me.ZedGraphControl1.IsEnableHPan = True
        Me.ZedGraphControl1.IsEnableVPan = True
        Me.ZedGraphControl1.IsEnableZoom = True
        Me.ZedGraphControl1.IsScrollY2 = True
        Me.ZedGraphControl1.IsShowContextMenu = True
        Me.ZedGraphControl1.IsShowHScrollBar = False
        Me.ZedGraphControl1.IsShowPointValues = True
        Me.ZedGraphControl1.IsShowVScrollBar = False
        Me.ZedGraphControl1.IsZoomOnMouseCenter = False
        Me.ZedGraphControl1.Location = New System.Drawing.Point(660, 424)
        Me.ZedGraphControl1.Name = "ZedGraphControl1"
        Me.ZedGraphControl1.PanButtons = System.Windows.Forms.MouseButtons.Left
        Me.ZedGraphControl1.PanButtons2 = System.Windows.Forms.MouseButtons.Middle
        Me.ZedGraphControl1.PanModifierKeys2 = CType(0, System.Windows.Forms.Keys)
        Me.ZedGraphControl1.PointDateFormat = "g"
        Me.ZedGraphControl1.PointValueFormat = "G"
        Me.ZedGraphControl1.ScrollMaxX = 0
        Me.ZedGraphControl1.ScrollMaxY = 0
        Me.ZedGraphControl1.ScrollMaxY2 = 0
        Me.ZedGraphControl1.ScrollMinX = 0
        Me.ZedGraphControl1.ScrollMinY = 0
        Me.ZedGraphControl1.ScrollMinY2 = 0
        Me.ZedGraphControl1.Size = New System.Drawing.Size(736, 432)
        Me.ZedGraphControl1.TabIndex = 67
        Me.ZedGraphControl1.Visible = False
        Me.ZedGraphControl1.ZoomButtons = System.Windows.Forms.MouseButtons.Left
        Me.ZedGraphControl1.ZoomButtons2 = System.Windows.Forms.MouseButtons.None
        Me.ZedGraphControl1.ZoomModifierKeys = CType(0, System.Windows.Forms.Keys)
        Me.ZedGraphControl1.ZoomModifierKeys2 = CType(0, System.Windows.Forms.Keys)
        Me.ZedGraphControl1.ZoomStepFraction = 0.1
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(496, 0)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(244, 17)
        Me.CheckBox1.TabIndex = 69
        Me.CheckBox1.Text = "Show Scan Data in the Grid after importing"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.GroupBox1.Controls.Add(Me.Button13)
        Me.GroupBox1.Controls.Add(Me.Button4)
        Me.GroupBox1.Controls.Add(Me.Button9)
        Me.GroupBox1.Controls.Add(Me.Button8)
        Me.GroupBox1.Controls.Add(Me.Button7)
        Me.GroupBox1.Controls.Add(Me.Button6)
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Location = New System.Drawing.Point(56, 416)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(628, 76)
        Me.GroupBox1.TabIndex = 70
        Me.GroupBox1.TabStop = False
        '
        'Button13
        '
        Me.Button13.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button13.Location = New System.Drawing.Point(334, 32)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(120, 23)
        Me.Button13.TabIndex = 78
        Me.Button13.Text = "Clear Graph"
        Me.Button13.Visible = False
        '
        'Button4
        '
        Me.Button4.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button4.Location = New System.Drawing.Point(470, 16)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(120, 23)
        Me.Button4.TabIndex = 72
        Me.Button4.Text = "Load txt or csv File"
        '
        'Button9
        '
        Me.Button9.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button9.Location = New System.Drawing.Point(470, 44)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(122, 23)
        Me.Button9.TabIndex = 76
        Me.Button9.Text = "Close"
        '
        'Button8
        '
        Me.Button8.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button8.Enabled = False
        Me.Button8.Location = New System.Drawing.Point(322, 44)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(122, 23)
        Me.Button8.TabIndex = 75
        Me.Button8.Text = "Export VE Changes"
        '
        'Button7
        '
        Me.Button7.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button7.Enabled = False
        Me.Button7.Location = New System.Drawing.Point(174, 44)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(122, 23)
        Me.Button7.TabIndex = 74
        Me.Button7.Text = "Export MAF Changes"
        '
        'Button6
        '
        Me.Button6.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button6.Enabled = False
        Me.Button6.Location = New System.Drawing.Point(322, 16)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(122, 23)
        Me.Button6.TabIndex = 73
        Me.Button6.Text = "Import VE Table"
        '
        'Button3
        '
        Me.Button3.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button3.Enabled = False
        Me.Button3.Location = New System.Drawing.Point(26, 44)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(122, 23)
        Me.Button3.TabIndex = 71
        Me.Button3.Text = "Export mg/cyl Table"
        '
        'Button2
        '
        Me.Button2.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button2.BackColor = System.Drawing.SystemColors.Control
        Me.Button2.Location = New System.Drawing.Point(26, 16)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(122, 23)
        Me.Button2.TabIndex = 70
        Me.Button2.Text = "Import scan data"
        '
        'Button1
        '
        Me.Button1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button1.Enabled = False
        Me.Button1.Location = New System.Drawing.Point(174, 16)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(122, 23)
        Me.Button1.TabIndex = 69
        Me.Button1.Text = "Import MAF table"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.GroupBox2.Controls.Add(Me.Button12)
        Me.GroupBox2.Controls.Add(Me.Button11)
        Me.GroupBox2.Controls.Add(Me.Button10)
        Me.GroupBox2.Location = New System.Drawing.Point(596, 440)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(628, 76)
        Me.GroupBox2.TabIndex = 79
        Me.GroupBox2.TabStop = False
        '
        'Button12
        '
        Me.Button12.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button12.Location = New System.Drawing.Point(422, 36)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(120, 23)
        Me.Button12.TabIndex = 81
        Me.Button12.Text = "Load New File"
        Me.Button12.Visible = False
        '
        'Button11
        '
        Me.Button11.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button11.Location = New System.Drawing.Point(254, 36)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(120, 23)
        Me.Button11.TabIndex = 80
        Me.Button11.Text = "Reload File"
        Me.Button11.Visible = False
        '
        'Button10
        '
        Me.Button10.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button10.Location = New System.Drawing.Point(86, 36)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(120, 23)
        Me.Button10.TabIndex = 79
        Me.Button10.Text = "Save As"
        Me.Button10.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.GroupBox3.Controls.Add(Me.Button17)
        Me.GroupBox3.Controls.Add(Me.Button16)
        Me.GroupBox3.Controls.Add(Me.ComboBox1)
        Me.GroupBox3.Controls.Add(Me.Button14)
        Me.GroupBox3.Controls.Add(Me.Button15)
        Me.GroupBox3.Controls.Add(Me.Button19)
        Me.GroupBox3.Controls.Add(Me.Button21)
        Me.GroupBox3.Controls.Add(Me.Button22)
        Me.GroupBox3.Location = New System.Drawing.Point(208, 448)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(628, 76)
        Me.GroupBox3.TabIndex = 80
        Me.GroupBox3.TabStop = False
        '
        'Button17
        '
        Me.Button17.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button17.Enabled = False
        Me.Button17.Location = New System.Drawing.Point(488, 45)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(122, 23)
        Me.Button17.TabIndex = 77
        Me.Button17.Text = "Create MBTS Table"
        '
        'Button16
        '
        Me.Button16.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button16.Enabled = False
        Me.Button16.Location = New System.Drawing.Point(328, 45)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(122, 23)
        Me.Button16.TabIndex = 76
        Me.Button16.Text = "Customize Grid"
        '
        'ComboBox1
        '
        Me.ComboBox1.Enabled = False
        Me.ComboBox1.Location = New System.Drawing.Point(328, 16)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(120, 21)
        Me.ComboBox1.TabIndex = 75
        '
        'Button14
        '
        Me.Button14.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button14.Enabled = False
        Me.Button14.Location = New System.Drawing.Point(488, 16)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(122, 23)
        Me.Button14.TabIndex = 74
        Me.Button14.Text = "Save New Table"
        '
        'Button15
        '
        Me.Button15.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button15.Enabled = False
        Me.Button15.Location = New System.Drawing.Point(176, 45)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(122, 23)
        Me.Button15.TabIndex = 72
        Me.Button15.Text = "Remove Timing"
        '
        'Button19
        '
        Me.Button19.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button19.Enabled = False
        Me.Button19.Location = New System.Drawing.Point(176, 16)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(122, 23)
        Me.Button19.TabIndex = 73
        Me.Button19.Text = "Add Timing"
        '
        'Button21
        '
        Me.Button21.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button21.BackColor = System.Drawing.SystemColors.Control
        Me.Button21.Enabled = False
        Me.Button21.Location = New System.Drawing.Point(24, 16)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(122, 23)
        Me.Button21.TabIndex = 70
        Me.Button21.Text = "Reload Spark Data"
        '
        'Button22
        '
        Me.Button22.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button22.Location = New System.Drawing.Point(24, 45)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(122, 23)
        Me.Button22.TabIndex = 69
        Me.Button22.Text = "Import Timing Table"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem4, Me.MenuItem11, Me.MenuItem19, Me.MenuItem50})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2, Me.MenuItem3, Me.MenuItem22, Me.MenuItem54, Me.MenuItem52, Me.MenuItem53, Me.MenuItem23})
        Me.MenuItem1.Text = "&File"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 0
        Me.MenuItem2.Text = "&New Spark Table Variance file"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "&Select Spark Table Variance file"
        '
        'MenuItem22
        '
        Me.MenuItem22.Index = 2
        Me.MenuItem22.Text = "-"
        '
        'MenuItem54
        '
        Me.MenuItem54.Enabled = False
        Me.MenuItem54.Index = 3
        Me.MenuItem54.Text = "Save Binary File"
        '
        'MenuItem52
        '
        Me.MenuItem52.Index = 4
        Me.MenuItem52.Text = "Read Binary File"
        '
        'MenuItem53
        '
        Me.MenuItem53.Index = 5
        Me.MenuItem53.Text = "-"
        '
        'MenuItem23
        '
        Me.MenuItem23.Index = 6
        Me.MenuItem23.Text = "Exit"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 1
        Me.MenuItem4.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem5, Me.MenuItem6, Me.MenuItem7, Me.MenuItem8, Me.MenuItem9, Me.MenuItem10})
        Me.MenuItem4.Text = "&Import"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 0
        Me.MenuItem5.Text = "Scan Data"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 1
        Me.MenuItem6.Text = "-"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 2
        Me.MenuItem7.Text = "MAF Table"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 3
        Me.MenuItem8.Text = "VE Table"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 4
        Me.MenuItem9.Text = "-"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 5
        Me.MenuItem10.Text = "Good Fuel Spark"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 2
        Me.MenuItem11.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem12, Me.MenuItem13, Me.MenuItem14, Me.MenuItem15, Me.MenuItem55, Me.MenuItem16, Me.MenuItem17, Me.MenuItem18, Me.MenuItem30, Me.MenuItem31})
        Me.MenuItem11.Text = "&Export"
        '
        'MenuItem12
        '
        Me.MenuItem12.Enabled = False
        Me.MenuItem12.Index = 0
        Me.MenuItem12.Text = "Mg/Cyl Table"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 1
        Me.MenuItem13.Text = "-"
        '
        'MenuItem14
        '
        Me.MenuItem14.Enabled = False
        Me.MenuItem14.Index = 2
        Me.MenuItem14.Text = "MAF Table Changes"
        '
        'MenuItem15
        '
        Me.MenuItem15.Enabled = False
        Me.MenuItem15.Index = 3
        Me.MenuItem15.Text = "VE Table Changes"
        '
        'MenuItem55
        '
        Me.MenuItem55.Enabled = False
        Me.MenuItem55.Index = 4
        Me.MenuItem55.Text = "IFR Table Changes"
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 5
        Me.MenuItem16.Text = "-"
        '
        'MenuItem17
        '
        Me.MenuItem17.Enabled = False
        Me.MenuItem17.Index = 6
        Me.MenuItem17.Text = "New Spark Table (GFS Table)"
        '
        'MenuItem18
        '
        Me.MenuItem18.Enabled = False
        Me.MenuItem18.Index = 7
        Me.MenuItem18.Text = "Mean Best Torque Spark Table"
        '
        'MenuItem30
        '
        Me.MenuItem30.Index = 8
        Me.MenuItem30.Text = "-"
        Me.MenuItem30.Visible = False
        '
        'MenuItem31
        '
        Me.MenuItem31.Index = 9
        Me.MenuItem31.Text = "Export Current Table"
        Me.MenuItem31.Visible = False
        '
        'MenuItem19
        '
        Me.MenuItem19.Index = 3
        Me.MenuItem19.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem20, Me.MenuItem21, Me.MenuItem28, Me.MenuItem24, Me.MenuItem25, Me.MenuItem26, Me.MenuItem27, Me.MenuItem33, Me.MenuItem34, Me.MenuItem37, Me.MenuItem38, Me.MenuItem36})
        Me.MenuItem19.Text = "Tools"
        '
        'MenuItem20
        '
        Me.MenuItem20.Enabled = False
        Me.MenuItem20.Index = 0
        Me.MenuItem20.Text = "Add Timing"
        '
        'MenuItem21
        '
        Me.MenuItem21.Enabled = False
        Me.MenuItem21.Index = 1
        Me.MenuItem21.Text = "Remove Timing"
        '
        'MenuItem28
        '
        Me.MenuItem28.Index = 2
        Me.MenuItem28.Text = "Clear KR History"
        '
        'MenuItem24
        '
        Me.MenuItem24.Index = 3
        Me.MenuItem24.Text = "-"
        '
        'MenuItem25
        '
        Me.MenuItem25.Index = 4
        Me.MenuItem25.Text = "Compare Timing Tables"
        '
        'MenuItem26
        '
        Me.MenuItem26.Index = 5
        Me.MenuItem26.Text = "-"
        '
        'MenuItem27
        '
        Me.MenuItem27.Enabled = False
        Me.MenuItem27.Index = 6
        Me.MenuItem27.Text = "SHAZAM!"
        '
        'MenuItem33
        '
        Me.MenuItem33.Index = 7
        Me.MenuItem33.Text = "-"
        '
        'MenuItem34
        '
        Me.MenuItem34.Checked = True
        Me.MenuItem34.Index = 8
        Me.MenuItem34.Text = "Limit PE Estimating to 3rd Gear"
        '
        'MenuItem37
        '
        Me.MenuItem37.Index = 9
        Me.MenuItem37.Text = "-"
        '
        'MenuItem38
        '
        Me.MenuItem38.Index = 10
        Me.MenuItem38.Text = "Set VE Table kPa Range"
        '
        'MenuItem36
        '
        Me.MenuItem36.Index = 11
        Me.MenuItem36.Text = "Set Minimum TP% for KR data"
        '
        'MenuItem50
        '
        Me.MenuItem50.Index = 4
        Me.MenuItem50.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem51})
        Me.MenuItem50.Text = "Bin File Tools"
        '
        'MenuItem51
        '
        Me.MenuItem51.Index = 0
        Me.MenuItem51.Text = "Get OSID"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 497)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(744, 16)
        Me.StatusBar1.TabIndex = 81
        '
        'Button23
        '
        Me.Button23.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button23.Location = New System.Drawing.Point(28, 416)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(16, 68)
        Me.Button23.TabIndex = 82
        Me.Button23.Text = "TEST"
        Me.Button23.Visible = False
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(744, 513)
        Me.Controls.Add(Me.Button23)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ZedGraphControl1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.GroupBox2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "Form1"
        Me.Text = "Table Modifier - The Scan Data Thingy"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        CType(Me.DataGrid3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage8.ResumeLayout(False)
        CType(Me.DataGrid6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage7.ResumeLayout(False)
        CType(Me.DataGrid5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage6.ResumeLayout(False)
        CType(Me.DataGrid4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage10.ResumeLayout(False)
        CType(Me.DataGrid8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage11.ResumeLayout(False)
        CType(Me.DataGrid9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage9.ResumeLayout(False)
        CType(Me.DataGrid7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage12.ResumeLayout(False)
        CType(Me.DataGrid10, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
