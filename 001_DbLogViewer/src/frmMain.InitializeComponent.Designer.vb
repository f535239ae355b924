<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.imgTabs = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.imgList_Navigation = New System.Windows.Forms.ImageList(Me.components)
        Me.imgList_PlayStop = New System.Windows.Forms.ImageList(Me.components)
        Me.imgList_Search = New System.Windows.Forms.ImageList(Me.components)
        Me.TT_Navigation = New System.Windows.Forms.ToolTip(Me.components)
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.TimerLogMain = New System.Windows.Forms.Timer(Me.components)
        Me.TimerTimeDisplay = New System.Windows.Forms.Timer(Me.components)
        Me.TimerServerInfo = New System.Windows.Forms.Timer(Me.components)
        Me.bgBetaChecker = New System.ComponentModel.BackgroundWorker
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.cMenu_Tray = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RestoreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.stxt_TimeFromLastLine = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblHG = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.txtCurrentInterval = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel
        Me.pRealTimeNavigation = New System.Windows.Forms.FlowLayoutPanel
        Me.btnRealTime_Play = New System.Windows.Forms.Button
        Me.btnRealTime_Stop = New System.Windows.Forms.Button
        Me.btnEasyNavigate_Prev = New System.Windows.Forms.Button
        Me.btnEasyNavigate_Next = New System.Windows.Forms.Button
        Me.btnSwapNavigartionSeverity = New System.Windows.Forms.Button
        Me.cMenu_SeverityChooser = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.VerboseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.InformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.WarningToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CriticalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.HighlightedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.lblBetaExpiredMessage = New System.Windows.Forms.Label
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.lbltxtQuickSeatch = New System.Windows.Forms.Label
        Me.txtExplorerTreeSearch = New System.Windows.Forms.TextBox
        Me.btnExplorerQuickSearch = New System.Windows.Forms.Button
        Me.lblExploreHistoryDaysLabel = New System.Windows.Forms.Label
        Me.lnkExploreHistoryModify = New System.Windows.Forms.LinkLabel
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.cMenu_Tree = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RefreshListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CopyMessageToClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SearchThisSourceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.log_id = New System.Windows.Forms.ColumnHeader
        Me.log_date = New System.Windows.Forms.ColumnHeader
        Me.Source = New System.Windows.Forms.ColumnHeader
        Me.Message = New System.Windows.Forms.ColumnHeader
        Me.cMenu_RTViewer = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ClearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AutoScrollListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CopyToClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSearchThisSource_RT = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRealTime_ExploreThisSource = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSuppressMessagesFromSelectedSourceToolStripMenuItem_RT = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHighlightSelectedSource = New System.Windows.Forms.ToolStripMenuItem
        Me.DefaultColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RandomColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.pSearchOptions = New System.Windows.Forms.Panel
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtSearch_Message = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.cboSources = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.chkSearchSeverity_Verbose = New System.Windows.Forms.CheckBox
        Me.chkSearchSeverity_Information = New System.Windows.Forms.CheckBox
        Me.chkSearchSeverity_Warning = New System.Windows.Forms.CheckBox
        Me.chkSearchSeverity_Critical = New System.Windows.Forms.CheckBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel
        Me.rSearchDateRange_All = New System.Windows.Forms.RadioButton
        Me.rSearchDateRange_Range = New System.Windows.Forms.RadioButton
        Me.dtSearchFrom = New System.Windows.Forms.DateTimePicker
        Me.Label16 = New System.Windows.Forms.Label
        Me.dtSearchTo = New System.Windows.Forms.DateTimePicker
        Me.pbSearchDateErrorImage = New System.Windows.Forms.PictureBox
        Me.chkSearchIncludeArchive = New System.Windows.Forms.CheckBox
        Me.chkSearch_OrderByDESC = New System.Windows.Forms.CheckBox
        Me.btnSearch = New System.Windows.Forms.Button
        Me.btnSearch_ShowSQL = New System.Windows.Forms.Button
        Me.lvSearchResults = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.cMenu_Search = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cMenu_Search_Copy = New System.Windows.Forms.ToolStripMenuItem
        Me.cMenu_Search_ExploreSource = New System.Windows.Forms.ToolStripMenuItem
        Me.GroupBoxConfigServer = New System.Windows.Forms.GroupBox
        Me.DlsqlAuthDialog1 = New DLSQLAuthDialog
        Me.btnLoadFromRepository = New DLAlphaButton
        Me.btnVerifyConnection = New DLAlphaButton
        Me.btnInstallDbExtension = New DLAlphaButton
        Me.btnHelpMe = New DLAlphaButton
        Me.Label7 = New System.Windows.Forms.Label
        Me.GroupConfigExplorer = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtConfig_DaysBackDefault = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtConfig_SQLTopDefault = New System.Windows.Forms.TextBox
        Me.GroupConfigRealtime = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtConfig_RealTimeInitalPreviewSize = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtConfig_RealTimeListViewMaxRows = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtConfig_RealTimeMaxBufferSize = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtConfig_RealTimePreviewSizeOnMaxBuffer = New System.Windows.Forms.TextBox
        Me.GroupConfigSearch = New System.Windows.Forms.GroupBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtConfig_SearchTimeout = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.GroupBoxConfigGeneral = New System.Windows.Forms.GroupBox
        Me.chkMinimizeToTray = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.btnHighlightColor = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.btnConfig_Save = New System.Windows.Forms.Button
        Me.lblSaved = New System.Windows.Forms.Label
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.lblServerStats_Title_Debug = New System.Windows.Forms.Label
        Me.lblServerStats_Title_Info = New System.Windows.Forms.Label
        Me.lblServerStats_Title_Warning = New System.Windows.Forms.Label
        Me.lblServerStats_Title_Error = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.lblServerStats_1_Debug = New System.Windows.Forms.Label
        Me.lblServerStats_1_Info = New System.Windows.Forms.Label
        Me.lblServerStats_1_Warning = New System.Windows.Forms.Label
        Me.lblServerStats_1_Error = New System.Windows.Forms.Label
        Me.lblServerStats_12_Debug = New System.Windows.Forms.Label
        Me.lblServerStats_12_Info = New System.Windows.Forms.Label
        Me.lblServerStats_12_Warning = New System.Windows.Forms.Label
        Me.lblServerStats_12_Error = New System.Windows.Forms.Label
        Me.lblServerStats_Total_Debug = New System.Windows.Forms.Label
        Me.lblServerStats_Total_Info = New System.Windows.Forms.Label
        Me.lblServerStats_Total_Warning = New System.Windows.Forms.Label
        Me.lblServerStats_Total_Error = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnServerInfoResync = New System.Windows.Forms.Button
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.lblServerStatsLastSyncInfo = New System.Windows.Forms.Label
        Me.GroupBoxServerInfo = New System.Windows.Forms.GroupBox
        Me.UcServerInfo1 = New ucServerInfo
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lblVersionInfo = New System.Windows.Forms.Label
        Me.lblVersionInfo2 = New System.Windows.Forms.Label
        Me.lnkHomepage = New System.Windows.Forms.LinkLabel
        Me.ContactLinks1 = New QuadeLio.ContactLinks
        Me.imgLatestVersionOk = New System.Windows.Forms.PictureBox
        Me.lblLatestVersionRunning = New System.Windows.Forms.Label
        Me.pbUpgrade1 = New System.Windows.Forms.Panel
        Me.lblNewVersionAvailable = New System.Windows.Forms.Label
        Me.btnUpgrade = New System.Windows.Forms.Button
        Me.pUpgradeProgress = New System.Windows.Forms.Panel
        Me.lblDownloading = New System.Windows.Forms.Label
        Me.pbUpgrade = New System.Windows.Forms.ProgressBar
        Me.btnHelpMe_Clone1 = New DLAlphaButton
        Me.PanelDebugConsole = New System.Windows.Forms.Panel
        Me.DlDebugConsole1 = New DLDebugConsole
        Me.wbHtmlHelp = New System.Windows.Forms.WebBrowser
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.cMenu_Tray.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.pRealTimeNavigation.SuspendLayout()
        Me.cMenu_SeverityChooser.SuspendLayout()
        Me.cMenu_Tree.SuspendLayout()
        Me.cMenu_RTViewer.SuspendLayout()
        Me.pSearchOptions.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.FlowLayoutPanel2.SuspendLayout()
        CType(Me.pbSearchDateErrorImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cMenu_Search.SuspendLayout()
        Me.GroupBoxConfigServer.SuspendLayout()
        Me.GroupConfigExplorer.SuspendLayout()
        Me.GroupConfigRealtime.SuspendLayout()
        Me.GroupConfigSearch.SuspendLayout()
        Me.GroupBoxConfigGeneral.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxServerInfo.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgLatestVersionOk, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pbUpgrade1.SuspendLayout()
        Me.pUpgradeProgress.SuspendLayout()
        Me.PanelDebugConsole.SuspendLayout()
        Me.SuspendLayout()
        '
        'imgTabs
        '
        Me.imgTabs.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imgTabs.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgTabs.TransparentColor = System.Drawing.Color.Transparent
        Me.imgTabs.Images.Add("explorer", New System.Drawing.Bitmap(16, 16))
        Me.imgTabs.Images.Add("realtime", New System.Drawing.Bitmap(16, 16))
        Me.imgTabs.Images.Add("search", New System.Drawing.Bitmap(16, 16))
        Me.imgTabs.Images.Add("config", New System.Drawing.Bitmap(16, 16))
        Me.imgTabs.Images.Add("serverstats", New System.Drawing.Bitmap(16, 16))
        Me.imgTabs.Images.Add("help", New System.Drawing.Bitmap(16, 16))
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.Add("root_OK", New System.Drawing.Bitmap(16, 16))
        Me.ImageList1.Images.Add("root_Warning", New System.Drawing.Bitmap(16, 16))
        Me.ImageList1.Images.Add("root_Error", New System.Drawing.Bitmap(16, 16))
        Me.ImageList1.Images.Add("OK", New System.Drawing.Bitmap(16, 16))
        Me.ImageList1.Images.Add("HasWarning", New System.Drawing.Bitmap(16, 16))
        Me.ImageList1.Images.Add("HasCritical", New System.Drawing.Bitmap(16, 16))
        '
        'imgList_Navigation
        '
        Me.imgList_Navigation.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imgList_Navigation.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgList_Navigation.TransparentColor = System.Drawing.Color.Transparent
        Me.imgList_Navigation.Images.Add("prev", New System.Drawing.Bitmap(16, 16))
        Me.imgList_Navigation.Images.Add("next", New System.Drawing.Bitmap(16, 16))
        Me.imgList_Navigation.Images.Add("swap", New System.Drawing.Bitmap(16, 16))
        '
        'imgList_PlayStop
        '
        Me.imgList_PlayStop.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imgList_PlayStop.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgList_PlayStop.TransparentColor = System.Drawing.Color.Transparent
        Me.imgList_PlayStop.Images.Add("play", New System.Drawing.Bitmap(16, 16))
        Me.imgList_PlayStop.Images.Add("stop", New System.Drawing.Bitmap(16, 16))
        '
        'imgList_Search
        '
        Me.imgList_Search.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imgList_Search.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgList_Search.TransparentColor = System.Drawing.Color.Transparent
        Me.imgList_Search.Images.Add("search", New System.Drawing.Bitmap(16, 16))
        '
        'TimerLogMain
        '
        Me.TimerLogMain.Interval = 1000
        '
        'TimerTimeDisplay
        '
        Me.TimerTimeDisplay.Interval = 1000
        '
        'TimerServerInfo
        '
        Me.TimerServerInfo.Interval = 2000
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenuStrip = Me.cMenu_Tray
        Me.NotifyIcon1.Icon = System.Drawing.Icon.FromHandle(New System.Drawing.Bitmap(16, 16).GetHicon())
        Me.NotifyIcon1.Text = "DbLogViewer"
        Me.NotifyIcon1.Visible = True
        '
        'cMenu_Tray
        '
        Me.cMenu_Tray.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RestoreToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.cMenu_Tray.Name = "cMenu_Tray"
        Me.cMenu_Tray.Size = New System.Drawing.Size(114, 48)
        '
        'RestoreToolStripMenuItem
        '
        Me.RestoreToolStripMenuItem.Name = "RestoreToolStripMenuItem"
        Me.RestoreToolStripMenuItem.Size = New System.Drawing.Size(113, 22)
        Me.RestoreToolStripMenuItem.Text = "Restore"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(113, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stxt_TimeFromLastLine, Me.lblHG, Me.ToolStripStatusLabel1, Me.txtCurrentInterval, Me.ToolStripStatusLabel2})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 639)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(984, 22)
        Me.StatusStrip1.TabIndex = 3
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'stxt_TimeFromLastLine
        '
        Me.stxt_TimeFromLastLine.ForeColor = System.Drawing.Color.Gray
        Me.stxt_TimeFromLastLine.Name = "stxt_TimeFromLastLine"
        Me.stxt_TimeFromLastLine.Size = New System.Drawing.Size(140, 17)
        Me.stxt_TimeFromLastLine.Text = "Time from last line: -"
        '
        'lblHG
        '
        Me.lblHG.Image = New System.Drawing.Bitmap(16, 16)
        Me.lblHG.Name = "lblHG"
        Me.lblHG.Size = New System.Drawing.Size(70, 17)
        Me.lblHG.Text = "Working..."
        Me.lblHG.Visible = False
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(90, 17)
        Me.ToolStripStatusLabel1.Text = "| Poll interval:"
        '
        'txtCurrentInterval
        '
        Me.txtCurrentInterval.Name = "txtCurrentInterval"
        Me.txtCurrentInterval.Size = New System.Drawing.Size(12, 17)
        Me.txtCurrentInterval.Text = "-"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(23, 17)
        Me.ToolStripStatusLabel2.Text = "ms"
        '
        'pRealTimeNavigation
        '
        Me.pRealTimeNavigation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pRealTimeNavigation.Controls.Add(Me.btnRealTime_Play)
        Me.pRealTimeNavigation.Controls.Add(Me.btnRealTime_Stop)
        Me.pRealTimeNavigation.Controls.Add(Me.btnEasyNavigate_Prev)
        Me.pRealTimeNavigation.Controls.Add(Me.btnEasyNavigate_Next)
        Me.pRealTimeNavigation.Controls.Add(Me.btnSwapNavigartionSeverity)
        Me.pRealTimeNavigation.Location = New System.Drawing.Point(760, 0)
        Me.pRealTimeNavigation.Margin = New System.Windows.Forms.Padding(0)
        Me.pRealTimeNavigation.Name = "pRealTimeNavigation"
        Me.pRealTimeNavigation.Size = New System.Drawing.Size(222, 23)
        Me.pRealTimeNavigation.TabIndex = 1
        Me.pRealTimeNavigation.Visible = False
        '
        'btnRealTime_Play
        '
        Me.btnRealTime_Play.ImageKey = "play"
        Me.btnRealTime_Play.ImageList = Me.imgList_PlayStop
        Me.btnRealTime_Play.Location = New System.Drawing.Point(1, 1)
        Me.btnRealTime_Play.Margin = New System.Windows.Forms.Padding(1)
        Me.btnRealTime_Play.Name = "btnRealTime_Play"
        Me.btnRealTime_Play.Size = New System.Drawing.Size(45, 21)
        Me.btnRealTime_Play.TabIndex = 0
        Me.btnRealTime_Play.Text = "Play"
        Me.TT_Navigation.SetToolTip(Me.btnRealTime_Play, "Resume real-time updates")
        Me.btnRealTime_Play.UseVisualStyleBackColor = True
        '
        'btnRealTime_Stop
        '
        Me.btnRealTime_Stop.ImageKey = "stop"
        Me.btnRealTime_Stop.ImageList = Me.imgList_PlayStop
        Me.btnRealTime_Stop.Location = New System.Drawing.Point(48, 1)
        Me.btnRealTime_Stop.Margin = New System.Windows.Forms.Padding(1)
        Me.btnRealTime_Stop.Name = "btnRealTime_Stop"
        Me.btnRealTime_Stop.Size = New System.Drawing.Size(45, 21)
        Me.btnRealTime_Stop.TabIndex = 1
        Me.btnRealTime_Stop.Text = "Stop"
        Me.TT_Navigation.SetToolTip(Me.btnRealTime_Stop, "Pause real-time updates")
        Me.btnRealTime_Stop.UseVisualStyleBackColor = True
        '
        'btnEasyNavigate_Prev
        '
        Me.btnEasyNavigate_Prev.ImageKey = "prev"
        Me.btnEasyNavigate_Prev.ImageList = Me.imgList_Navigation
        Me.btnEasyNavigate_Prev.Location = New System.Drawing.Point(95, 1)
        Me.btnEasyNavigate_Prev.Margin = New System.Windows.Forms.Padding(1)
        Me.btnEasyNavigate_Prev.Name = "btnEasyNavigate_Prev"
        Me.btnEasyNavigate_Prev.Size = New System.Drawing.Size(45, 21)
        Me.btnEasyNavigate_Prev.TabIndex = 2
        Me.btnEasyNavigate_Prev.Text = "Prev"
        Me.TT_Navigation.SetToolTip(Me.btnEasyNavigate_Prev, "Previous line of the chosen colour")
        Me.btnEasyNavigate_Prev.UseVisualStyleBackColor = False
        '
        'btnEasyNavigate_Next
        '
        Me.btnEasyNavigate_Next.ImageKey = "next"
        Me.btnEasyNavigate_Next.ImageList = Me.imgList_Navigation
        Me.btnEasyNavigate_Next.Location = New System.Drawing.Point(142, 1)
        Me.btnEasyNavigate_Next.Margin = New System.Windows.Forms.Padding(1)
        Me.btnEasyNavigate_Next.Name = "btnEasyNavigate_Next"
        Me.btnEasyNavigate_Next.Size = New System.Drawing.Size(45, 21)
        Me.btnEasyNavigate_Next.TabIndex = 3
        Me.btnEasyNavigate_Next.Text = "Next"
        Me.TT_Navigation.SetToolTip(Me.btnEasyNavigate_Next, "Next line of the chosen colour")
        Me.btnEasyNavigate_Next.UseVisualStyleBackColor = False
        '
        'btnSwapNavigartionSeverity
        '
        Me.btnSwapNavigartionSeverity.ImageKey = "swap"
        Me.btnSwapNavigartionSeverity.ImageList = Me.imgList_Navigation
        Me.btnSwapNavigartionSeverity.Location = New System.Drawing.Point(189, 1)
        Me.btnSwapNavigartionSeverity.Margin = New System.Windows.Forms.Padding(1)
        Me.btnSwapNavigartionSeverity.Name = "btnSwapNavigartionSeverity"
        Me.btnSwapNavigartionSeverity.Size = New System.Drawing.Size(30, 21)
        Me.btnSwapNavigartionSeverity.TabIndex = 4
        Me.btnSwapNavigartionSeverity.Text = "..."
        Me.TT_Navigation.SetToolTip(Me.btnSwapNavigartionSeverity, "Choose the colour to navigate by")
        Me.btnSwapNavigartionSeverity.UseVisualStyleBackColor = True
        '
        'cMenu_SeverityChooser
        '
        Me.cMenu_SeverityChooser.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VerboseToolStripMenuItem, Me.InformationToolStripMenuItem, Me.WarningToolStripMenuItem, Me.CriticalToolStripMenuItem, Me.ToolStripMenuItem1, Me.HighlightedToolStripMenuItem})
        Me.cMenu_SeverityChooser.Name = "cMenu_SeverityChooser"
        Me.cMenu_SeverityChooser.Size = New System.Drawing.Size(140, 120)
        '
        'VerboseToolStripMenuItem
        '
        Me.VerboseToolStripMenuItem.Name = "VerboseToolStripMenuItem"
        Me.VerboseToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.VerboseToolStripMenuItem.Text = "Verbose"
        '
        'InformationToolStripMenuItem
        '
        Me.InformationToolStripMenuItem.Name = "InformationToolStripMenuItem"
        Me.InformationToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.InformationToolStripMenuItem.Text = "Information"
        '
        'WarningToolStripMenuItem
        '
        Me.WarningToolStripMenuItem.Name = "WarningToolStripMenuItem"
        Me.WarningToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.WarningToolStripMenuItem.Text = "Warning"
        '
        'CriticalToolStripMenuItem
        '
        Me.CriticalToolStripMenuItem.Name = "CriticalToolStripMenuItem"
        Me.CriticalToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.CriticalToolStripMenuItem.Text = "Critical"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(136, 6)
        '
        'HighlightedToolStripMenuItem
        '
        Me.HighlightedToolStripMenuItem.Name = "HighlightedToolStripMenuItem"
        Me.HighlightedToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.HighlightedToolStripMenuItem.Text = "Highlighted"
        '
        'lblBetaExpiredMessage
        '
        Me.lblBetaExpiredMessage.BackColor = System.Drawing.Color.LightYellow
        Me.lblBetaExpiredMessage.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblBetaExpiredMessage.ForeColor = System.Drawing.Color.Red
        Me.lblBetaExpiredMessage.Location = New System.Drawing.Point(0, 0)
        Me.lblBetaExpiredMessage.Name = "lblBetaExpiredMessage"
        Me.lblBetaExpiredMessage.Size = New System.Drawing.Size(984, 20)
        Me.lblBetaExpiredMessage.TabIndex = 2
        Me.lblBetaExpiredMessage.Text = "This beta version expires in a few days."
        Me.lblBetaExpiredMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblBetaExpiredMessage.Visible = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.ImageList = Me.imgTabs
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(984, 639)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.TreeView1)
        Me.TabPage1.Controls.Add(Me.btnRefresh)
        Me.TabPage1.Controls.Add(Me.lbltxtQuickSeatch)
        Me.TabPage1.Controls.Add(Me.txtExplorerTreeSearch)
        Me.TabPage1.Controls.Add(Me.btnExplorerQuickSearch)
        Me.TabPage1.Controls.Add(Me.lblExploreHistoryDaysLabel)
        Me.TabPage1.Controls.Add(Me.lnkExploreHistoryModify)
        Me.TabPage1.ImageKey = "explorer"
        Me.TabPage1.Location = New System.Drawing.Point(4, 23)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(976, 612)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Explorer"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(6, 6)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(75, 23)
        Me.btnRefresh.TabIndex = 0
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'lbltxtQuickSeatch
        '
        Me.lbltxtQuickSeatch.AutoSize = True
        Me.lbltxtQuickSeatch.Location = New System.Drawing.Point(95, 11)
        Me.lbltxtQuickSeatch.Name = "lbltxtQuickSeatch"
        Me.lbltxtQuickSeatch.Size = New System.Drawing.Size(72, 13)
        Me.lbltxtQuickSeatch.TabIndex = 1
        Me.lbltxtQuickSeatch.Text = "Quick search:"
        '
        'txtExplorerTreeSearch
        '
        Me.txtExplorerTreeSearch.Location = New System.Drawing.Point(175, 8)
        Me.txtExplorerTreeSearch.Name = "txtExplorerTreeSearch"
        Me.txtExplorerTreeSearch.Size = New System.Drawing.Size(200, 20)
        Me.txtExplorerTreeSearch.TabIndex = 2
        '
        'btnExplorerQuickSearch
        '
        Me.btnExplorerQuickSearch.Location = New System.Drawing.Point(381, 6)
        Me.btnExplorerQuickSearch.Name = "btnExplorerQuickSearch"
        Me.btnExplorerQuickSearch.Size = New System.Drawing.Size(75, 23)
        Me.btnExplorerQuickSearch.TabIndex = 3
        Me.btnExplorerQuickSearch.Text = "Find"
        Me.btnExplorerQuickSearch.UseVisualStyleBackColor = True
        '
        'lblExploreHistoryDaysLabel
        '
        Me.lblExploreHistoryDaysLabel.Location = New System.Drawing.Point(480, 11)
        Me.lblExploreHistoryDaysLabel.Name = "lblExploreHistoryDaysLabel"
        Me.lblExploreHistoryDaysLabel.Size = New System.Drawing.Size(180, 13)
        Me.lblExploreHistoryDaysLabel.TabIndex = 4
        Me.lblExploreHistoryDaysLabel.Text = "History"
        '
        'lnkExploreHistoryModify
        '
        Me.lnkExploreHistoryModify.AutoSize = True
        Me.lnkExploreHistoryModify.Location = New System.Drawing.Point(665, 11)
        Me.lnkExploreHistoryModify.Name = "lnkExploreHistoryModify"
        Me.lnkExploreHistoryModify.Size = New System.Drawing.Size(38, 13)
        Me.lnkExploreHistoryModify.TabIndex = 5
        Me.lnkExploreHistoryModify.TabStop = True
        Me.lnkExploreHistoryModify.Text = "Modify"
        '
        'TreeView1
        '
        Me.TreeView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeView1.ContextMenuStrip = Me.cMenu_Tree
        Me.TreeView1.HideSelection = False
        Me.TreeView1.Location = New System.Drawing.Point(6, 35)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.ShowNodeToolTips = True
        Me.TreeView1.Size = New System.Drawing.Size(964, 571)
        Me.TreeView1.StateImageList = Me.ImageList1
        Me.TreeView1.TabIndex = 6
        '
        'cMenu_Tree
        '
        Me.cMenu_Tree.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RefreshListToolStripMenuItem, Me.GetToolStripMenuItem, Me.CopyMessageToClipboardToolStripMenuItem, Me.SearchThisSourceToolStripMenuItem})
        Me.cMenu_Tree.Name = "cMenu_Tree"
        Me.cMenu_Tree.Size = New System.Drawing.Size(220, 92)
        '
        'RefreshListToolStripMenuItem
        '
        Me.RefreshListToolStripMenuItem.Name = "RefreshListToolStripMenuItem"
        Me.RefreshListToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.RefreshListToolStripMenuItem.Text = "Refresh list"
        '
        'GetToolStripMenuItem
        '
        Me.GetToolStripMenuItem.Name = "GetToolStripMenuItem"
        Me.GetToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.GetToolStripMenuItem.Text = "Get (all history)"
        '
        'CopyMessageToClipboardToolStripMenuItem
        '
        Me.CopyMessageToClipboardToolStripMenuItem.Name = "CopyMessageToClipboardToolStripMenuItem"
        Me.CopyMessageToClipboardToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.CopyMessageToClipboardToolStripMenuItem.Text = "Copy message to clipboard"
        '
        'SearchThisSourceToolStripMenuItem
        '
        Me.SearchThisSourceToolStripMenuItem.Name = "SearchThisSourceToolStripMenuItem"
        Me.SearchThisSourceToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.SearchThisSourceToolStripMenuItem.Text = "Search this source"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ListView1)
        Me.TabPage2.ImageKey = "realtime"
        Me.TabPage2.Location = New System.Drawing.Point(4, 23)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(976, 612)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Real-time"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.log_id, Me.log_date, Me.Source, Me.Message})
        Me.ListView1.ContextMenuStrip = Me.cMenu_RTViewer
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(3, 3)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(970, 606)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'log_id
        '
        Me.log_id.Text = "ID"
        Me.log_id.Width = 70
        '
        'log_date
        '
        Me.log_date.Text = "Date"
        Me.log_date.Width = 140
        '
        'Source
        '
        Me.Source.Text = "Source"
        Me.Source.Width = 160
        '
        'Message
        '
        Me.Message.Text = "Message"
        Me.Message.Width = 560
        '
        'cMenu_RTViewer
        '
        Me.cMenu_RTViewer.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ClearToolStripMenuItem, Me.AutoScrollListToolStripMenuItem, Me.CopyToClipboardToolStripMenuItem, Me.mnuSearchThisSource_RT, Me.mnuRealTime_ExploreThisSource, Me.mnuSuppressMessagesFromSelectedSourceToolStripMenuItem_RT, Me.mnuHighlightSelectedSource})
        Me.cMenu_RTViewer.Name = "cMenu_RTViewer"
        Me.cMenu_RTViewer.Size = New System.Drawing.Size(290, 158)
        '
        'ClearToolStripMenuItem
        '
        Me.ClearToolStripMenuItem.Name = "ClearToolStripMenuItem"
        Me.ClearToolStripMenuItem.Size = New System.Drawing.Size(289, 22)
        Me.ClearToolStripMenuItem.Text = "Clear"
        '
        'AutoScrollListToolStripMenuItem
        '
        Me.AutoScrollListToolStripMenuItem.Checked = True
        Me.AutoScrollListToolStripMenuItem.CheckOnClick = True
        Me.AutoScrollListToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AutoScrollListToolStripMenuItem.Name = "AutoScrollListToolStripMenuItem"
        Me.AutoScrollListToolStripMenuItem.Size = New System.Drawing.Size(289, 22)
        Me.AutoScrollListToolStripMenuItem.Text = "Auto-scroll list"
        '
        'CopyToClipboardToolStripMenuItem
        '
        Me.CopyToClipboardToolStripMenuItem.Name = "CopyToClipboardToolStripMenuItem"
        Me.CopyToClipboardToolStripMenuItem.Size = New System.Drawing.Size(289, 22)
        Me.CopyToClipboardToolStripMenuItem.Text = "Copy to clipboard"
        '
        'mnuSearchThisSource_RT
        '
        Me.mnuSearchThisSource_RT.Name = "mnuSearchThisSource_RT"
        Me.mnuSearchThisSource_RT.Size = New System.Drawing.Size(289, 22)
        Me.mnuSearchThisSource_RT.Text = "Search this source"
        '
        'mnuRealTime_ExploreThisSource
        '
        Me.mnuRealTime_ExploreThisSource.Name = "mnuRealTime_ExploreThisSource"
        Me.mnuRealTime_ExploreThisSource.Size = New System.Drawing.Size(289, 22)
        Me.mnuRealTime_ExploreThisSource.Text = "Explore this source"
        '
        'mnuSuppressMessagesFromSelectedSourceToolStripMenuItem_RT
        '
        Me.mnuSuppressMessagesFromSelectedSourceToolStripMenuItem_RT.Name = "mnuSuppressMessagesFromSelectedSourceToolStripMenuItem_RT"
        Me.mnuSuppressMessagesFromSelectedSourceToolStripMenuItem_RT.Size = New System.Drawing.Size(289, 22)
        Me.mnuSuppressMessagesFromSelectedSourceToolStripMenuItem_RT.Text = "Suppress messages from selected source"
        '
        'mnuHighlightSelectedSource
        '
        Me.mnuHighlightSelectedSource.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DefaultColorToolStripMenuItem, Me.RandomColorToolStripMenuItem})
        Me.mnuHighlightSelectedSource.Name = "mnuHighlightSelectedSource"
        Me.mnuHighlightSelectedSource.Size = New System.Drawing.Size(289, 22)
        Me.mnuHighlightSelectedSource.Text = "Highlight selected source"
        '
        'DefaultColorToolStripMenuItem
        '
        Me.DefaultColorToolStripMenuItem.Name = "DefaultColorToolStripMenuItem"
        Me.DefaultColorToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.DefaultColorToolStripMenuItem.Text = "Default colour"
        '
        'RandomColorToolStripMenuItem
        '
        Me.RandomColorToolStripMenuItem.Name = "RandomColorToolStripMenuItem"
        Me.RandomColorToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.RandomColorToolStripMenuItem.Text = "Random colour"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.lvSearchResults)
        Me.TabPage4.Controls.Add(Me.pSearchOptions)
        Me.TabPage4.ImageKey = "search"
        Me.TabPage4.Location = New System.Drawing.Point(4, 23)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(976, 612)
        Me.TabPage4.TabIndex = 2
        Me.TabPage4.Text = "Search"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'pSearchOptions
        '
        Me.pSearchOptions.Controls.Add(Me.Label10)
        Me.pSearchOptions.Controls.Add(Me.txtSearch_Message)
        Me.pSearchOptions.Controls.Add(Me.Label11)
        Me.pSearchOptions.Controls.Add(Me.cboSources)
        Me.pSearchOptions.Controls.Add(Me.Label12)
        Me.pSearchOptions.Controls.Add(Me.FlowLayoutPanel1)
        Me.pSearchOptions.Controls.Add(Me.Label15)
        Me.pSearchOptions.Controls.Add(Me.FlowLayoutPanel2)
        Me.pSearchOptions.Controls.Add(Me.chkSearchIncludeArchive)
        Me.pSearchOptions.Controls.Add(Me.chkSearch_OrderByDESC)
        Me.pSearchOptions.Controls.Add(Me.btnSearch)
        Me.pSearchOptions.Controls.Add(Me.btnSearch_ShowSQL)
        Me.pSearchOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.pSearchOptions.Location = New System.Drawing.Point(3, 3)
        Me.pSearchOptions.Name = "pSearchOptions"
        Me.pSearchOptions.Size = New System.Drawing.Size(970, 125)
        Me.pSearchOptions.TabIndex = 0
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(8, 11)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(93, 13)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Message contains:"
        '
        'txtSearch_Message
        '
        Me.txtSearch_Message.Location = New System.Drawing.Point(120, 8)
        Me.txtSearch_Message.Name = "txtSearch_Message"
        Me.txtSearch_Message.Size = New System.Drawing.Size(400, 20)
        Me.txtSearch_Message.TabIndex = 1
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(8, 38)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(44, 13)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "Source:"
        '
        'cboSources
        '
        Me.cboSources.FormattingEnabled = True
        Me.cboSources.Location = New System.Drawing.Point(120, 35)
        Me.cboSources.Name = "cboSources"
        Me.cboSources.Size = New System.Drawing.Size(250, 21)
        Me.cboSources.TabIndex = 3
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(8, 66)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(48, 13)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = "Severity:"
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.chkSearchSeverity_Verbose)
        Me.FlowLayoutPanel1.Controls.Add(Me.chkSearchSeverity_Information)
        Me.FlowLayoutPanel1.Controls.Add(Me.chkSearchSeverity_Warning)
        Me.FlowLayoutPanel1.Controls.Add(Me.chkSearchSeverity_Critical)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(117, 60)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(400, 26)
        Me.FlowLayoutPanel1.TabIndex = 5
        '
        'chkSearchSeverity_Verbose
        '
        Me.chkSearchSeverity_Verbose.AutoSize = True
        Me.chkSearchSeverity_Verbose.Checked = True
        Me.chkSearchSeverity_Verbose.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSearchSeverity_Verbose.Location = New System.Drawing.Point(3, 3)
        Me.chkSearchSeverity_Verbose.Name = "chkSearchSeverity_Verbose"
        Me.chkSearchSeverity_Verbose.Size = New System.Drawing.Size(65, 17)
        Me.chkSearchSeverity_Verbose.TabIndex = 0
        Me.chkSearchSeverity_Verbose.Text = "Verbose"
        Me.chkSearchSeverity_Verbose.UseVisualStyleBackColor = True
        '
        'chkSearchSeverity_Information
        '
        Me.chkSearchSeverity_Information.AutoSize = True
        Me.chkSearchSeverity_Information.Checked = True
        Me.chkSearchSeverity_Information.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSearchSeverity_Information.Location = New System.Drawing.Point(74, 3)
        Me.chkSearchSeverity_Information.Name = "chkSearchSeverity_Information"
        Me.chkSearchSeverity_Information.Size = New System.Drawing.Size(78, 17)
        Me.chkSearchSeverity_Information.TabIndex = 1
        Me.chkSearchSeverity_Information.Text = "Information"
        Me.chkSearchSeverity_Information.UseVisualStyleBackColor = True
        '
        'chkSearchSeverity_Warning
        '
        Me.chkSearchSeverity_Warning.AutoSize = True
        Me.chkSearchSeverity_Warning.Checked = True
        Me.chkSearchSeverity_Warning.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSearchSeverity_Warning.Location = New System.Drawing.Point(158, 3)
        Me.chkSearchSeverity_Warning.Name = "chkSearchSeverity_Warning"
        Me.chkSearchSeverity_Warning.Size = New System.Drawing.Size(66, 17)
        Me.chkSearchSeverity_Warning.TabIndex = 2
        Me.chkSearchSeverity_Warning.Text = "Warning"
        Me.chkSearchSeverity_Warning.UseVisualStyleBackColor = True
        '
        'chkSearchSeverity_Critical
        '
        Me.chkSearchSeverity_Critical.AutoSize = True
        Me.chkSearchSeverity_Critical.Checked = True
        Me.chkSearchSeverity_Critical.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSearchSeverity_Critical.Location = New System.Drawing.Point(230, 3)
        Me.chkSearchSeverity_Critical.Name = "chkSearchSeverity_Critical"
        Me.chkSearchSeverity_Critical.Size = New System.Drawing.Size(57, 17)
        Me.chkSearchSeverity_Critical.TabIndex = 3
        Me.chkSearchSeverity_Critical.Text = "Critical"
        Me.chkSearchSeverity_Critical.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(8, 96)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(33, 13)
        Me.Label15.TabIndex = 6
        Me.Label15.Text = "Date:"
        '
        'FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.Controls.Add(Me.rSearchDateRange_All)
        Me.FlowLayoutPanel2.Controls.Add(Me.rSearchDateRange_Range)
        Me.FlowLayoutPanel2.Controls.Add(Me.dtSearchFrom)
        Me.FlowLayoutPanel2.Controls.Add(Me.Label16)
        Me.FlowLayoutPanel2.Controls.Add(Me.dtSearchTo)
        Me.FlowLayoutPanel2.Controls.Add(Me.pbSearchDateErrorImage)
        Me.FlowLayoutPanel2.Location = New System.Drawing.Point(117, 89)
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Size = New System.Drawing.Size(560, 30)
        Me.FlowLayoutPanel2.TabIndex = 7
        '
        'rSearchDateRange_All
        '
        Me.rSearchDateRange_All.AutoSize = True
        Me.rSearchDateRange_All.Checked = True
        Me.rSearchDateRange_All.Location = New System.Drawing.Point(3, 5)
        Me.rSearchDateRange_All.Margin = New System.Windows.Forms.Padding(3, 5, 3, 3)
        Me.rSearchDateRange_All.Name = "rSearchDateRange_All"
        Me.rSearchDateRange_All.Size = New System.Drawing.Size(36, 17)
        Me.rSearchDateRange_All.TabIndex = 0
        Me.rSearchDateRange_All.TabStop = True
        Me.rSearchDateRange_All.Text = "All"
        Me.rSearchDateRange_All.UseVisualStyleBackColor = True
        '
        'rSearchDateRange_Range
        '
        Me.rSearchDateRange_Range.AutoSize = True
        Me.rSearchDateRange_Range.Location = New System.Drawing.Point(45, 5)
        Me.rSearchDateRange_Range.Margin = New System.Windows.Forms.Padding(3, 5, 3, 3)
        Me.rSearchDateRange_Range.Name = "rSearchDateRange_Range"
        Me.rSearchDateRange_Range.Size = New System.Drawing.Size(51, 17)
        Me.rSearchDateRange_Range.TabIndex = 1
        Me.rSearchDateRange_Range.Text = "From:"
        Me.rSearchDateRange_Range.UseVisualStyleBackColor = True
        '
        'dtSearchFrom
        '
        Me.dtSearchFrom.CustomFormat = "yyyy-MM-dd HH:mm"
        Me.dtSearchFrom.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtSearchFrom.Location = New System.Drawing.Point(102, 3)
        Me.dtSearchFrom.Enabled = False
        Me.dtSearchFrom.Name = "dtSearchFrom"
        Me.dtSearchFrom.Size = New System.Drawing.Size(140, 20)
        Me.dtSearchFrom.TabIndex = 2
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(248, 7)
        Me.Label16.Margin = New System.Windows.Forms.Padding(3, 7, 3, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(19, 13)
        Me.Label16.TabIndex = 3
        Me.Label16.Text = "to:"
        '
        'dtSearchTo
        '
        Me.dtSearchTo.CustomFormat = "yyyy-MM-dd HH:mm"
        Me.dtSearchTo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtSearchTo.Location = New System.Drawing.Point(273, 3)
        Me.dtSearchTo.Enabled = False
        Me.dtSearchTo.Name = "dtSearchTo"
        Me.dtSearchTo.Size = New System.Drawing.Size(140, 20)
        Me.dtSearchTo.TabIndex = 4
        '
        'pbSearchDateErrorImage
        '
        Me.pbSearchDateErrorImage.Image = New System.Drawing.Bitmap(16, 16)
        Me.pbSearchDateErrorImage.Location = New System.Drawing.Point(419, 5)
        Me.pbSearchDateErrorImage.Margin = New System.Windows.Forms.Padding(3, 5, 3, 3)
        Me.pbSearchDateErrorImage.Name = "pbSearchDateErrorImage"
        Me.pbSearchDateErrorImage.Size = New System.Drawing.Size(16, 16)
        Me.pbSearchDateErrorImage.TabIndex = 5
        Me.pbSearchDateErrorImage.TabStop = False
        Me.pbSearchDateErrorImage.Visible = False
        '
        'chkSearchIncludeArchive
        '
        Me.chkSearchIncludeArchive.AutoSize = True
        Me.chkSearchIncludeArchive.Location = New System.Drawing.Point(540, 10)
        Me.chkSearchIncludeArchive.Name = "chkSearchIncludeArchive"
        Me.chkSearchIncludeArchive.Size = New System.Drawing.Size(100, 17)
        Me.chkSearchIncludeArchive.TabIndex = 8
        Me.chkSearchIncludeArchive.Text = "Include archive"
        Me.chkSearchIncludeArchive.UseVisualStyleBackColor = True
        '
        'chkSearch_OrderByDESC
        '
        Me.chkSearch_OrderByDESC.AutoSize = True
        Me.chkSearch_OrderByDESC.Checked = True
        Me.chkSearch_OrderByDESC.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSearch_OrderByDESC.Location = New System.Drawing.Point(540, 37)
        Me.chkSearch_OrderByDESC.Name = "chkSearch_OrderByDESC"
        Me.chkSearch_OrderByDESC.Size = New System.Drawing.Size(85, 17)
        Me.chkSearch_OrderByDESC.TabIndex = 9
        Me.chkSearch_OrderByDESC.Text = "Newest first"
        Me.chkSearch_OrderByDESC.UseVisualStyleBackColor = True
        '
        'btnSearch
        '
        Me.btnSearch.ImageKey = "search"
        Me.btnSearch.ImageList = Me.imgList_Search
        Me.btnSearch.Location = New System.Drawing.Point(700, 6)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(100, 30)
        Me.btnSearch.TabIndex = 10
        Me.btnSearch.Text = "Search"
        Me.btnSearch.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'btnSearch_ShowSQL
        '
        Me.btnSearch_ShowSQL.Location = New System.Drawing.Point(700, 42)
        Me.btnSearch_ShowSQL.Name = "btnSearch_ShowSQL"
        Me.btnSearch_ShowSQL.Size = New System.Drawing.Size(100, 25)
        Me.btnSearch_ShowSQL.TabIndex = 11
        Me.btnSearch_ShowSQL.Text = "Show SQL"
        Me.btnSearch_ShowSQL.UseVisualStyleBackColor = True
        '
        'lvSearchResults
        '
        Me.lvSearchResults.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.lvSearchResults.ContextMenuStrip = Me.cMenu_Search
        Me.lvSearchResults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvSearchResults.FullRowSelect = True
        Me.lvSearchResults.HideSelection = False
        Me.lvSearchResults.Location = New System.Drawing.Point(3, 128)
        Me.lvSearchResults.Name = "lvSearchResults"
        Me.lvSearchResults.Size = New System.Drawing.Size(970, 481)
        Me.lvSearchResults.TabIndex = 1
        Me.lvSearchResults.UseCompatibleStateImageBehavior = False
        Me.lvSearchResults.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ID"
        Me.ColumnHeader1.Width = 70
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Date"
        Me.ColumnHeader2.Width = 140
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Source"
        Me.ColumnHeader3.Width = 160
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Message"
        Me.ColumnHeader4.Width = 560
        '
        'cMenu_Search
        '
        Me.cMenu_Search.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cMenu_Search_Copy, Me.cMenu_Search_ExploreSource})
        Me.cMenu_Search.Name = "cMenu_Search"
        Me.cMenu_Search.Size = New System.Drawing.Size(150, 48)
        '
        'cMenu_Search_Copy
        '
        Me.cMenu_Search_Copy.Name = "cMenu_Search_Copy"
        Me.cMenu_Search_Copy.Size = New System.Drawing.Size(149, 22)
        Me.cMenu_Search_Copy.Text = "Copy"
        '
        'cMenu_Search_ExploreSource
        '
        Me.cMenu_Search_ExploreSource.Name = "cMenu_Search_ExploreSource"
        Me.cMenu_Search_ExploreSource.Size = New System.Drawing.Size(149, 22)
        Me.cMenu_Search_ExploreSource.Text = "Explore source"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBoxConfigServer)
        Me.TabPage3.Controls.Add(Me.Label7)
        Me.TabPage3.Controls.Add(Me.GroupConfigExplorer)
        Me.TabPage3.Controls.Add(Me.GroupConfigRealtime)
        Me.TabPage3.Controls.Add(Me.GroupConfigSearch)
        Me.TabPage3.Controls.Add(Me.GroupBoxConfigGeneral)
        Me.TabPage3.Controls.Add(Me.btnConfig_Save)
        Me.TabPage3.Controls.Add(Me.lblSaved)
        Me.TabPage3.ImageKey = "config"
        Me.TabPage3.Location = New System.Drawing.Point(4, 23)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(976, 612)
        Me.TabPage3.TabIndex = 3
        Me.TabPage3.Text = "Config"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBoxConfigServer
        '
        Me.GroupBoxConfigServer.Controls.Add(Me.DlsqlAuthDialog1)
        Me.GroupBoxConfigServer.Controls.Add(Me.btnLoadFromRepository)
        Me.GroupBoxConfigServer.Controls.Add(Me.btnVerifyConnection)
        Me.GroupBoxConfigServer.Controls.Add(Me.btnInstallDbExtension)
        Me.GroupBoxConfigServer.Controls.Add(Me.btnHelpMe)
        Me.GroupBoxConfigServer.Location = New System.Drawing.Point(6, 6)
        Me.GroupBoxConfigServer.Name = "GroupBoxConfigServer"
        Me.GroupBoxConfigServer.Size = New System.Drawing.Size(575, 310)
        Me.GroupBoxConfigServer.TabIndex = 0
        Me.GroupBoxConfigServer.TabStop = False
        Me.GroupBoxConfigServer.Text = "Log server connection"
        '
        'DlsqlAuthDialog1
        '
        Me.DlsqlAuthDialog1.Location = New System.Drawing.Point(6, 19)
        Me.DlsqlAuthDialog1.Name = "DlsqlAuthDialog1"
        Me.DlsqlAuthDialog1.ShowTestConnection = False
        Me.DlsqlAuthDialog1.Size = New System.Drawing.Size(562, 238)
        Me.DlsqlAuthDialog1.TabIndex = 0
        '
        'btnLoadFromRepository
        '
        Me.btnLoadFromRepository.Caption = "Load from Repository"
        Me.btnLoadFromRepository.Location = New System.Drawing.Point(6, 266)
        Me.btnLoadFromRepository.Name = "btnLoadFromRepository"
        Me.btnLoadFromRepository.Size = New System.Drawing.Size(140, 32)
        Me.btnLoadFromRepository.TabIndex = 1
        '
        'btnVerifyConnection
        '
        Me.btnVerifyConnection.Caption = "Verify Connection"
        Me.btnVerifyConnection.Location = New System.Drawing.Point(152, 266)
        Me.btnVerifyConnection.Name = "btnVerifyConnection"
        Me.btnVerifyConnection.Size = New System.Drawing.Size(130, 32)
        Me.btnVerifyConnection.TabIndex = 2
        '
        'btnInstallDbExtension
        '
        Me.btnInstallDbExtension.Caption = "Install Log Extension"
        Me.btnInstallDbExtension.Location = New System.Drawing.Point(288, 266)
        Me.btnInstallDbExtension.Name = "btnInstallDbExtension"
        Me.btnInstallDbExtension.Size = New System.Drawing.Size(150, 32)
        Me.btnInstallDbExtension.TabIndex = 3
        '
        'btnHelpMe
        '
        Me.btnHelpMe.Caption = "Help"
        Me.btnHelpMe.Location = New System.Drawing.Point(444, 266)
        Me.btnHelpMe.Name = "btnHelpMe"
        Me.btnHelpMe.Size = New System.Drawing.Size(100, 32)
        Me.btnHelpMe.TabIndex = 4
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 325)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(260, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Connection changes are applied when you press Save."
        '
        'GroupConfigExplorer
        '
        Me.GroupConfigExplorer.Controls.Add(Me.Label1)
        Me.GroupConfigExplorer.Controls.Add(Me.txtConfig_DaysBackDefault)
        Me.GroupConfigExplorer.Controls.Add(Me.Label2)
        Me.GroupConfigExplorer.Controls.Add(Me.txtConfig_SQLTopDefault)
        Me.GroupConfigExplorer.Location = New System.Drawing.Point(590, 6)
        Me.GroupConfigExplorer.Name = "GroupConfigExplorer"
        Me.GroupConfigExplorer.Size = New System.Drawing.Size(380, 80)
        Me.GroupConfigExplorer.TabIndex = 2
        Me.GroupConfigExplorer.TabStop = False
        Me.GroupConfigExplorer.Text = "Explorer"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(132, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "History days back (default):"
        '
        'txtConfig_DaysBackDefault
        '
        Me.txtConfig_DaysBackDefault.Location = New System.Drawing.Point(250, 19)
        Me.txtConfig_DaysBackDefault.Name = "txtConfig_DaysBackDefault"
        Me.txtConfig_DaysBackDefault.Size = New System.Drawing.Size(100, 20)
        Me.txtConfig_DaysBackDefault.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(137, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Messages shown per source:"
        '
        'txtConfig_SQLTopDefault
        '
        Me.txtConfig_SQLTopDefault.Location = New System.Drawing.Point(250, 47)
        Me.txtConfig_SQLTopDefault.Name = "txtConfig_SQLTopDefault"
        Me.txtConfig_SQLTopDefault.Size = New System.Drawing.Size(100, 20)
        Me.txtConfig_SQLTopDefault.TabIndex = 3
        '
        'GroupConfigRealtime
        '
        Me.GroupConfigRealtime.Controls.Add(Me.Label3)
        Me.GroupConfigRealtime.Controls.Add(Me.txtConfig_RealTimeInitalPreviewSize)
        Me.GroupConfigRealtime.Controls.Add(Me.Label4)
        Me.GroupConfigRealtime.Controls.Add(Me.txtConfig_RealTimeListViewMaxRows)
        Me.GroupConfigRealtime.Controls.Add(Me.Label5)
        Me.GroupConfigRealtime.Controls.Add(Me.txtConfig_RealTimeMaxBufferSize)
        Me.GroupConfigRealtime.Controls.Add(Me.Label6)
        Me.GroupConfigRealtime.Controls.Add(Me.txtConfig_RealTimePreviewSizeOnMaxBuffer)
        Me.GroupConfigRealtime.Location = New System.Drawing.Point(590, 92)
        Me.GroupConfigRealtime.Name = "GroupConfigRealtime"
        Me.GroupConfigRealtime.Size = New System.Drawing.Size(380, 135)
        Me.GroupConfigRealtime.TabIndex = 3
        Me.GroupConfigRealtime.TabStop = False
        Me.GroupConfigRealtime.Text = "Real-time"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Initial preview size:"
        '
        'txtConfig_RealTimeInitalPreviewSize
        '
        Me.txtConfig_RealTimeInitalPreviewSize.Location = New System.Drawing.Point(250, 19)
        Me.txtConfig_RealTimeInitalPreviewSize.Name = "txtConfig_RealTimeInitalPreviewSize"
        Me.txtConfig_RealTimeInitalPreviewSize.Size = New System.Drawing.Size(100, 20)
        Me.txtConfig_RealTimeInitalPreviewSize.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 50)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(110, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Maximum rows in list:"
        '
        'txtConfig_RealTimeListViewMaxRows
        '
        Me.txtConfig_RealTimeListViewMaxRows.Location = New System.Drawing.Point(250, 47)
        Me.txtConfig_RealTimeListViewMaxRows.Name = "txtConfig_RealTimeListViewMaxRows"
        Me.txtConfig_RealTimeListViewMaxRows.Size = New System.Drawing.Size(100, 20)
        Me.txtConfig_RealTimeListViewMaxRows.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 78)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(110, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Maximum buffer size:"
        '
        'txtConfig_RealTimeMaxBufferSize
        '
        Me.txtConfig_RealTimeMaxBufferSize.Location = New System.Drawing.Point(250, 75)
        Me.txtConfig_RealTimeMaxBufferSize.Name = "txtConfig_RealTimeMaxBufferSize"
        Me.txtConfig_RealTimeMaxBufferSize.Size = New System.Drawing.Size(100, 20)
        Me.txtConfig_RealTimeMaxBufferSize.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 106)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(170, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Preview size when buffer is full:"
        '
        'txtConfig_RealTimePreviewSizeOnMaxBuffer
        '
        Me.txtConfig_RealTimePreviewSizeOnMaxBuffer.Location = New System.Drawing.Point(250, 103)
        Me.txtConfig_RealTimePreviewSizeOnMaxBuffer.Name = "txtConfig_RealTimePreviewSizeOnMaxBuffer"
        Me.txtConfig_RealTimePreviewSizeOnMaxBuffer.Size = New System.Drawing.Size(100, 20)
        Me.txtConfig_RealTimePreviewSizeOnMaxBuffer.TabIndex = 7
        '
        'GroupConfigSearch
        '
        Me.GroupConfigSearch.Controls.Add(Me.Label13)
        Me.GroupConfigSearch.Controls.Add(Me.txtConfig_SearchTimeout)
        Me.GroupConfigSearch.Controls.Add(Me.Label14)
        Me.GroupConfigSearch.Location = New System.Drawing.Point(590, 233)
        Me.GroupConfigSearch.Name = "GroupConfigSearch"
        Me.GroupConfigSearch.Size = New System.Drawing.Size(380, 55)
        Me.GroupConfigSearch.TabIndex = 4
        Me.GroupConfigSearch.TabStop = False
        Me.GroupConfigSearch.Text = "Search"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(10, 22)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(82, 13)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Search timeout:"
        '
        'txtConfig_SearchTimeout
        '
        Me.txtConfig_SearchTimeout.Location = New System.Drawing.Point(250, 19)
        Me.txtConfig_SearchTimeout.Name = "txtConfig_SearchTimeout"
        Me.txtConfig_SearchTimeout.Size = New System.Drawing.Size(60, 20)
        Me.txtConfig_SearchTimeout.TabIndex = 1
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(316, 22)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(47, 13)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "seconds"
        '
        'GroupBoxConfigGeneral
        '
        Me.GroupBoxConfigGeneral.Controls.Add(Me.chkMinimizeToTray)
        Me.GroupBoxConfigGeneral.Controls.Add(Me.Label8)
        Me.GroupBoxConfigGeneral.Controls.Add(Me.btnHighlightColor)
        Me.GroupBoxConfigGeneral.Controls.Add(Me.Label9)
        Me.GroupBoxConfigGeneral.Location = New System.Drawing.Point(590, 294)
        Me.GroupBoxConfigGeneral.Name = "GroupBoxConfigGeneral"
        Me.GroupBoxConfigGeneral.Size = New System.Drawing.Size(380, 80)
        Me.GroupBoxConfigGeneral.TabIndex = 5
        Me.GroupBoxConfigGeneral.TabStop = False
        Me.GroupBoxConfigGeneral.Text = "General"
        '
        'chkMinimizeToTray
        '
        Me.chkMinimizeToTray.AutoSize = True
        Me.chkMinimizeToTray.Location = New System.Drawing.Point(10, 20)
        Me.chkMinimizeToTray.Name = "chkMinimizeToTray"
        Me.chkMinimizeToTray.Size = New System.Drawing.Size(100, 17)
        Me.chkMinimizeToTray.TabIndex = 0
        Me.chkMinimizeToTray.Text = "Minimize to tray"
        Me.chkMinimizeToTray.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(10, 50)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(87, 13)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Highlight colour:"
        '
        'btnHighlightColor
        '
        Me.btnHighlightColor.BackColor = System.Drawing.Color.Yellow
        Me.btnHighlightColor.Location = New System.Drawing.Point(250, 45)
        Me.btnHighlightColor.Name = "btnHighlightColor"
        Me.btnHighlightColor.Size = New System.Drawing.Size(60, 23)
        Me.btnHighlightColor.TabIndex = 2
        Me.btnHighlightColor.UseVisualStyleBackColor = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(316, 50)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(55, 13)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "(click it)"
        '
        'btnConfig_Save
        '
        Me.btnConfig_Save.Location = New System.Drawing.Point(590, 385)
        Me.btnConfig_Save.Name = "btnConfig_Save"
        Me.btnConfig_Save.Size = New System.Drawing.Size(100, 30)
        Me.btnConfig_Save.TabIndex = 6
        Me.btnConfig_Save.Text = "Save"
        Me.btnConfig_Save.UseVisualStyleBackColor = True
        '
        'lblSaved
        '
        Me.lblSaved.AutoSize = True
        Me.lblSaved.ForeColor = System.Drawing.Color.Green
        Me.lblSaved.Location = New System.Drawing.Point(700, 394)
        Me.lblSaved.Name = "lblSaved"
        Me.lblSaved.Size = New System.Drawing.Size(38, 13)
        Me.lblSaved.TabIndex = 7
        Me.lblSaved.Text = "Saved"
        Me.lblSaved.Visible = False
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.GroupBox7)
        Me.TabPage6.Controls.Add(Me.Panel1)
        Me.TabPage6.Controls.Add(Me.GroupBoxServerInfo)
        Me.TabPage6.ImageKey = "serverstats"
        Me.TabPage6.Location = New System.Drawing.Point(4, 23)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(976, 612)
        Me.TabPage6.TabIndex = 4
        Me.TabPage6.Text = "Server Stats"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.lblServerStats_Title_Debug)
        Me.GroupBox7.Controls.Add(Me.lblServerStats_Title_Info)
        Me.GroupBox7.Controls.Add(Me.lblServerStats_Title_Warning)
        Me.GroupBox7.Controls.Add(Me.lblServerStats_Title_Error)
        Me.GroupBox7.Controls.Add(Me.Label17)
        Me.GroupBox7.Controls.Add(Me.Label18)
        Me.GroupBox7.Controls.Add(Me.Label19)
        Me.GroupBox7.Controls.Add(Me.lblServerStats_1_Debug)
        Me.GroupBox7.Controls.Add(Me.lblServerStats_1_Info)
        Me.GroupBox7.Controls.Add(Me.lblServerStats_1_Warning)
        Me.GroupBox7.Controls.Add(Me.lblServerStats_1_Error)
        Me.GroupBox7.Controls.Add(Me.lblServerStats_12_Debug)
        Me.GroupBox7.Controls.Add(Me.lblServerStats_12_Info)
        Me.GroupBox7.Controls.Add(Me.lblServerStats_12_Warning)
        Me.GroupBox7.Controls.Add(Me.lblServerStats_12_Error)
        Me.GroupBox7.Controls.Add(Me.lblServerStats_Total_Debug)
        Me.GroupBox7.Controls.Add(Me.lblServerStats_Total_Info)
        Me.GroupBox7.Controls.Add(Me.lblServerStats_Total_Warning)
        Me.GroupBox7.Controls.Add(Me.lblServerStats_Total_Error)
        Me.GroupBox7.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(430, 140)
        Me.GroupBox7.TabIndex = 0
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Log messages"
        '
        'lblServerStats_Title_Debug
        '
        Me.lblServerStats_Title_Debug.Location = New System.Drawing.Point(120, 20)
        Me.lblServerStats_Title_Debug.Name = "lblServerStats_Title_Debug"
        Me.lblServerStats_Title_Debug.Size = New System.Drawing.Size(70, 15)
        Me.lblServerStats_Title_Debug.TabIndex = 0
        Me.lblServerStats_Title_Debug.Text = "Debug"
        '
        'lblServerStats_Title_Info
        '
        Me.lblServerStats_Title_Info.Location = New System.Drawing.Point(195, 20)
        Me.lblServerStats_Title_Info.Name = "lblServerStats_Title_Info"
        Me.lblServerStats_Title_Info.Size = New System.Drawing.Size(70, 15)
        Me.lblServerStats_Title_Info.TabIndex = 1
        Me.lblServerStats_Title_Info.Text = "Info"
        '
        'lblServerStats_Title_Warning
        '
        Me.lblServerStats_Title_Warning.Location = New System.Drawing.Point(270, 20)
        Me.lblServerStats_Title_Warning.Name = "lblServerStats_Title_Warning"
        Me.lblServerStats_Title_Warning.Size = New System.Drawing.Size(70, 15)
        Me.lblServerStats_Title_Warning.TabIndex = 2
        Me.lblServerStats_Title_Warning.Text = "Warning"
        '
        'lblServerStats_Title_Error
        '
        Me.lblServerStats_Title_Error.Location = New System.Drawing.Point(345, 20)
        Me.lblServerStats_Title_Error.Name = "lblServerStats_Title_Error"
        Me.lblServerStats_Title_Error.Size = New System.Drawing.Size(70, 15)
        Me.lblServerStats_Title_Error.TabIndex = 3
        Me.lblServerStats_Title_Error.Text = "Error"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(10, 45)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(100, 15)
        Me.Label17.TabIndex = 4
        Me.Label17.Text = "Last hour"
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(10, 75)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(100, 15)
        Me.Label18.TabIndex = 5
        Me.Label18.Text = "Last 12 hours"
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(10, 105)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(100, 15)
        Me.Label19.TabIndex = 6
        Me.Label19.Text = "Total"
        '
        'lblServerStats_1_Debug
        '
        Me.lblServerStats_1_Debug.Location = New System.Drawing.Point(120, 45)
        Me.lblServerStats_1_Debug.Name = "lblServerStats_1_Debug"
        Me.lblServerStats_1_Debug.Size = New System.Drawing.Size(70, 15)
        Me.lblServerStats_1_Debug.TabIndex = 7
        Me.lblServerStats_1_Debug.Text = "0"
        '
        'lblServerStats_1_Info
        '
        Me.lblServerStats_1_Info.Location = New System.Drawing.Point(195, 45)
        Me.lblServerStats_1_Info.Name = "lblServerStats_1_Info"
        Me.lblServerStats_1_Info.Size = New System.Drawing.Size(70, 15)
        Me.lblServerStats_1_Info.TabIndex = 8
        Me.lblServerStats_1_Info.Text = "0"
        '
        'lblServerStats_1_Warning
        '
        Me.lblServerStats_1_Warning.Location = New System.Drawing.Point(270, 45)
        Me.lblServerStats_1_Warning.Name = "lblServerStats_1_Warning"
        Me.lblServerStats_1_Warning.Size = New System.Drawing.Size(70, 15)
        Me.lblServerStats_1_Warning.TabIndex = 9
        Me.lblServerStats_1_Warning.Text = "0"
        '
        'lblServerStats_1_Error
        '
        Me.lblServerStats_1_Error.Location = New System.Drawing.Point(345, 45)
        Me.lblServerStats_1_Error.Name = "lblServerStats_1_Error"
        Me.lblServerStats_1_Error.Size = New System.Drawing.Size(70, 15)
        Me.lblServerStats_1_Error.TabIndex = 10
        Me.lblServerStats_1_Error.Text = "0"
        '
        'lblServerStats_12_Debug
        '
        Me.lblServerStats_12_Debug.Location = New System.Drawing.Point(120, 75)
        Me.lblServerStats_12_Debug.Name = "lblServerStats_12_Debug"
        Me.lblServerStats_12_Debug.Size = New System.Drawing.Size(70, 15)
        Me.lblServerStats_12_Debug.TabIndex = 11
        Me.lblServerStats_12_Debug.Text = "0"
        '
        'lblServerStats_12_Info
        '
        Me.lblServerStats_12_Info.Location = New System.Drawing.Point(195, 75)
        Me.lblServerStats_12_Info.Name = "lblServerStats_12_Info"
        Me.lblServerStats_12_Info.Size = New System.Drawing.Size(70, 15)
        Me.lblServerStats_12_Info.TabIndex = 12
        Me.lblServerStats_12_Info.Text = "0"
        '
        'lblServerStats_12_Warning
        '
        Me.lblServerStats_12_Warning.Location = New System.Drawing.Point(270, 75)
        Me.lblServerStats_12_Warning.Name = "lblServerStats_12_Warning"
        Me.lblServerStats_12_Warning.Size = New System.Drawing.Size(70, 15)
        Me.lblServerStats_12_Warning.TabIndex = 13
        Me.lblServerStats_12_Warning.Text = "0"
        '
        'lblServerStats_12_Error
        '
        Me.lblServerStats_12_Error.Location = New System.Drawing.Point(345, 75)
        Me.lblServerStats_12_Error.Name = "lblServerStats_12_Error"
        Me.lblServerStats_12_Error.Size = New System.Drawing.Size(70, 15)
        Me.lblServerStats_12_Error.TabIndex = 14
        Me.lblServerStats_12_Error.Text = "0"
        '
        'lblServerStats_Total_Debug
        '
        Me.lblServerStats_Total_Debug.Location = New System.Drawing.Point(120, 105)
        Me.lblServerStats_Total_Debug.Name = "lblServerStats_Total_Debug"
        Me.lblServerStats_Total_Debug.Size = New System.Drawing.Size(70, 15)
        Me.lblServerStats_Total_Debug.TabIndex = 15
        Me.lblServerStats_Total_Debug.Text = "0"
        '
        'lblServerStats_Total_Info
        '
        Me.lblServerStats_Total_Info.Location = New System.Drawing.Point(195, 105)
        Me.lblServerStats_Total_Info.Name = "lblServerStats_Total_Info"
        Me.lblServerStats_Total_Info.Size = New System.Drawing.Size(70, 15)
        Me.lblServerStats_Total_Info.TabIndex = 16
        Me.lblServerStats_Total_Info.Text = "0"
        '
        'lblServerStats_Total_Warning
        '
        Me.lblServerStats_Total_Warning.Location = New System.Drawing.Point(270, 105)
        Me.lblServerStats_Total_Warning.Name = "lblServerStats_Total_Warning"
        Me.lblServerStats_Total_Warning.Size = New System.Drawing.Size(70, 15)
        Me.lblServerStats_Total_Warning.TabIndex = 17
        Me.lblServerStats_Total_Warning.Text = "0"
        '
        'lblServerStats_Total_Error
        '
        Me.lblServerStats_Total_Error.Location = New System.Drawing.Point(345, 105)
        Me.lblServerStats_Total_Error.Name = "lblServerStats_Total_Error"
        Me.lblServerStats_Total_Error.Size = New System.Drawing.Size(70, 15)
        Me.lblServerStats_Total_Error.TabIndex = 18
        Me.lblServerStats_Total_Error.Text = "0"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnServerInfoResync)
        Me.Panel1.Controls.Add(Me.PictureBox2)
        Me.Panel1.Controls.Add(Me.lblServerStatsLastSyncInfo)
        Me.Panel1.Location = New System.Drawing.Point(6, 152)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(430, 56)
        Me.Panel1.TabIndex = 1
        '
        'btnServerInfoResync
        '
        Me.btnServerInfoResync.Location = New System.Drawing.Point(0, 0)
        Me.btnServerInfoResync.Name = "btnServerInfoResync"
        Me.btnServerInfoResync.Size = New System.Drawing.Size(90, 25)
        Me.btnServerInfoResync.TabIndex = 0
        Me.btnServerInfoResync.Text = "Resync"
        Me.btnServerInfoResync.UseVisualStyleBackColor = True
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(0, 33)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox2.TabIndex = 1
        Me.PictureBox2.TabStop = False
        '
        'lblServerStatsLastSyncInfo
        '
        Me.lblServerStatsLastSyncInfo.AutoSize = True
        Me.lblServerStatsLastSyncInfo.Location = New System.Drawing.Point(20, 34)
        Me.lblServerStatsLastSyncInfo.Name = "lblServerStatsLastSyncInfo"
        Me.lblServerStatsLastSyncInfo.Size = New System.Drawing.Size(70, 13)
        Me.lblServerStatsLastSyncInfo.TabIndex = 2
        Me.lblServerStatsLastSyncInfo.Tag = "Last synced with %1 at %2"
        Me.lblServerStatsLastSyncInfo.Text = "Not synced yet"
        '
        'GroupBoxServerInfo
        '
        Me.GroupBoxServerInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxServerInfo.Controls.Add(Me.UcServerInfo1)
        Me.GroupBoxServerInfo.Location = New System.Drawing.Point(442, 6)
        Me.GroupBoxServerInfo.Name = "GroupBoxServerInfo"
        Me.GroupBoxServerInfo.Size = New System.Drawing.Size(528, 400)
        Me.GroupBoxServerInfo.TabIndex = 2
        Me.GroupBoxServerInfo.TabStop = False
        Me.GroupBoxServerInfo.Text = "Server information (MS SQL Server)"
        '
        'UcServerInfo1
        '
        Me.UcServerInfo1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcServerInfo1.Location = New System.Drawing.Point(3, 16)
        Me.UcServerInfo1.Name = "UcServerInfo1"
        Me.UcServerInfo1.Size = New System.Drawing.Size(522, 381)
        Me.UcServerInfo1.TabIndex = 0
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.PictureBox1)
        Me.TabPage5.Controls.Add(Me.lblVersionInfo)
        Me.TabPage5.Controls.Add(Me.lblVersionInfo2)
        Me.TabPage5.Controls.Add(Me.lnkHomepage)
        Me.TabPage5.Controls.Add(Me.ContactLinks1)
        Me.TabPage5.Controls.Add(Me.imgLatestVersionOk)
        Me.TabPage5.Controls.Add(Me.lblLatestVersionRunning)
        Me.TabPage5.Controls.Add(Me.pbUpgrade1)
        Me.TabPage5.Controls.Add(Me.btnHelpMe_Clone1)
        Me.TabPage5.Controls.Add(Me.PanelDebugConsole)
        Me.TabPage5.Controls.Add(Me.wbHtmlHelp)
        Me.TabPage5.ImageKey = "help"
        Me.TabPage5.Location = New System.Drawing.Point(4, 23)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(976, 612)
        Me.TabPage5.TabIndex = 5
        Me.TabPage5.Text = "Help"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(6, 6)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'lblVersionInfo
        '
        Me.lblVersionInfo.AutoSize = True
        Me.lblVersionInfo.Location = New System.Drawing.Point(60, 6)
        Me.lblVersionInfo.Name = "lblVersionInfo"
        Me.lblVersionInfo.Size = New System.Drawing.Size(45, 13)
        Me.lblVersionInfo.TabIndex = 1
        Me.lblVersionInfo.Text = "Version:"
        '
        'lblVersionInfo2
        '
        Me.lblVersionInfo2.AutoSize = True
        Me.lblVersionInfo2.Location = New System.Drawing.Point(60, 24)
        Me.lblVersionInfo2.Name = "lblVersionInfo2"
        Me.lblVersionInfo2.Size = New System.Drawing.Size(0, 13)
        Me.lblVersionInfo2.TabIndex = 2
        '
        'lnkHomepage
        '
        Me.lnkHomepage.AutoSize = True
        Me.lnkHomepage.Location = New System.Drawing.Point(60, 42)
        Me.lnkHomepage.Name = "lnkHomepage"
        Me.lnkHomepage.Size = New System.Drawing.Size(140, 13)
        Me.lnkHomepage.TabIndex = 3
        Me.lnkHomepage.TabStop = True
        Me.lnkHomepage.Text = "http://www.vendor.example"
        '
        'ContactLinks1
        '
        Me.ContactLinks1.Location = New System.Drawing.Point(330, 6)
        Me.ContactLinks1.Name = "ContactLinks1"
        Me.ContactLinks1.Size = New System.Drawing.Size(233, 52)
        Me.ContactLinks1.TabIndex = 4
        '
        'imgLatestVersionOk
        '
        Me.imgLatestVersionOk.Image = New System.Drawing.Bitmap(16, 16)
        Me.imgLatestVersionOk.Location = New System.Drawing.Point(580, 8)
        Me.imgLatestVersionOk.Name = "imgLatestVersionOk"
        Me.imgLatestVersionOk.Size = New System.Drawing.Size(16, 16)
        Me.imgLatestVersionOk.TabIndex = 5
        Me.imgLatestVersionOk.TabStop = False
        Me.imgLatestVersionOk.Visible = False
        '
        'lblLatestVersionRunning
        '
        Me.lblLatestVersionRunning.AutoSize = True
        Me.lblLatestVersionRunning.Location = New System.Drawing.Point(600, 10)
        Me.lblLatestVersionRunning.Name = "lblLatestVersionRunning"
        Me.lblLatestVersionRunning.Size = New System.Drawing.Size(180, 13)
        Me.lblLatestVersionRunning.TabIndex = 6
        Me.lblLatestVersionRunning.Text = "You are running the latest version."
        Me.lblLatestVersionRunning.Visible = False
        '
        'pbUpgrade1
        '
        Me.pbUpgrade1.Controls.Add(Me.lblNewVersionAvailable)
        Me.pbUpgrade1.Controls.Add(Me.btnUpgrade)
        Me.pbUpgrade1.Controls.Add(Me.pUpgradeProgress)
        Me.pbUpgrade1.Location = New System.Drawing.Point(580, 6)
        Me.pbUpgrade1.Name = "pbUpgrade1"
        Me.pbUpgrade1.Size = New System.Drawing.Size(390, 60)
        Me.pbUpgrade1.TabIndex = 7
        Me.pbUpgrade1.Visible = False
        '
        'lblNewVersionAvailable
        '
        Me.lblNewVersionAvailable.AutoSize = True
        Me.lblNewVersionAvailable.Location = New System.Drawing.Point(3, 6)
        Me.lblNewVersionAvailable.Name = "lblNewVersionAvailable"
        Me.lblNewVersionAvailable.Size = New System.Drawing.Size(140, 13)
        Me.lblNewVersionAvailable.TabIndex = 0
        Me.lblNewVersionAvailable.Text = "A new version is available."
        '
        'btnUpgrade
        '
        Me.btnUpgrade.Location = New System.Drawing.Point(200, 1)
        Me.btnUpgrade.Name = "btnUpgrade"
        Me.btnUpgrade.Size = New System.Drawing.Size(90, 23)
        Me.btnUpgrade.TabIndex = 1
        Me.btnUpgrade.Text = "Upgrade"
        Me.btnUpgrade.UseVisualStyleBackColor = True
        '
        'pUpgradeProgress
        '
        Me.pUpgradeProgress.Controls.Add(Me.lblDownloading)
        Me.pUpgradeProgress.Controls.Add(Me.pbUpgrade)
        Me.pUpgradeProgress.Location = New System.Drawing.Point(3, 28)
        Me.pUpgradeProgress.Name = "pUpgradeProgress"
        Me.pUpgradeProgress.Size = New System.Drawing.Size(384, 28)
        Me.pUpgradeProgress.TabIndex = 2
        Me.pUpgradeProgress.Visible = False
        '
        'lblDownloading
        '
        Me.lblDownloading.AutoSize = True
        Me.lblDownloading.Location = New System.Drawing.Point(0, 7)
        Me.lblDownloading.Name = "lblDownloading"
        Me.lblDownloading.Size = New System.Drawing.Size(80, 13)
        Me.lblDownloading.TabIndex = 0
        Me.lblDownloading.Text = "Downloading..."
        '
        'pbUpgrade
        '
        Me.pbUpgrade.Location = New System.Drawing.Point(90, 4)
        Me.pbUpgrade.Maximum = 100
        Me.pbUpgrade.Minimum = 0
        Me.pbUpgrade.Name = "pbUpgrade"
        Me.pbUpgrade.Size = New System.Drawing.Size(290, 20)
        Me.pbUpgrade.TabIndex = 1
        '
        'btnHelpMe_Clone1
        '
        Me.btnHelpMe_Clone1.Caption = "Help"
        Me.btnHelpMe_Clone1.Location = New System.Drawing.Point(6, 62)
        Me.btnHelpMe_Clone1.Name = "btnHelpMe_Clone1"
        Me.btnHelpMe_Clone1.Size = New System.Drawing.Size(100, 28)
        Me.btnHelpMe_Clone1.TabIndex = 8
        '
        'PanelDebugConsole
        '
        Me.PanelDebugConsole.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelDebugConsole.Controls.Add(Me.DlDebugConsole1)
        Me.PanelDebugConsole.Location = New System.Drawing.Point(6, 96)
        Me.PanelDebugConsole.Name = "PanelDebugConsole"
        Me.PanelDebugConsole.Size = New System.Drawing.Size(964, 180)
        Me.PanelDebugConsole.TabIndex = 9
        '
        'DlDebugConsole1
        '
        Me.DlDebugConsole1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DlDebugConsole1.Location = New System.Drawing.Point(0, 0)
        Me.DlDebugConsole1.Name = "DlDebugConsole1"
        Me.DlDebugConsole1.Size = New System.Drawing.Size(964, 180)
        Me.DlDebugConsole1.TabIndex = 0
        '
        'wbHtmlHelp
        '
        Me.wbHtmlHelp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.wbHtmlHelp.Location = New System.Drawing.Point(6, 96)
        Me.wbHtmlHelp.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbHtmlHelp.Name = "wbHtmlHelp"
        Me.wbHtmlHelp.Size = New System.Drawing.Size(964, 510)
        Me.wbHtmlHelp.TabIndex = 10
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 661)
        Me.Controls.Add(Me.pRealTimeNavigation)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.lblBetaExpiredMessage)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Name = "frmMain"
        Me.Text = "DbLogViewer"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.cMenu_Tray.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.pRealTimeNavigation.ResumeLayout(False)
        Me.cMenu_SeverityChooser.ResumeLayout(False)
        Me.cMenu_Tree.ResumeLayout(False)
        Me.cMenu_RTViewer.ResumeLayout(False)
        Me.pSearchOptions.ResumeLayout(False)
        Me.pSearchOptions.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.FlowLayoutPanel2.ResumeLayout(False)
        Me.FlowLayoutPanel2.PerformLayout()
        CType(Me.pbSearchDateErrorImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cMenu_Search.ResumeLayout(False)
        Me.GroupBoxConfigServer.ResumeLayout(False)
        Me.GroupConfigExplorer.ResumeLayout(False)
        Me.GroupConfigExplorer.PerformLayout()
        Me.GroupConfigRealtime.ResumeLayout(False)
        Me.GroupConfigRealtime.PerformLayout()
        Me.GroupConfigSearch.ResumeLayout(False)
        Me.GroupConfigSearch.PerformLayout()
        Me.GroupBoxConfigGeneral.ResumeLayout(False)
        Me.GroupBoxConfigGeneral.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxServerInfo.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgLatestVersionOk, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pbUpgrade1.ResumeLayout(False)
        Me.pbUpgrade1.PerformLayout()
        Me.pUpgradeProgress.ResumeLayout(False)
        Me.pUpgradeProgress.PerformLayout()
        Me.PanelDebugConsole.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
