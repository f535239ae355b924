Partial Class UCRepository
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCRepository))
        Me.Thread_DTLoader = New System.ComponentModel.BackgroundWorker
        Me.BackgroundWorker1_OnlineStatus = New System.ComponentModel.BackgroundWorker
        Me.BackgroundWorker2_VersionStatus = New System.ComponentModel.BackgroundWorker
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip2 = New System.Windows.Forms.ToolTip(Me.components)
        Me.mnu_Repository_Main = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuMain_Reload = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuMain_Configuration = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuMain_Version_Disabled = New System.Windows.Forms.ToolStripMenuItem
        Me.cMenu_Tree = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cMenu_Server = New System.Windows.Forms.ToolStripMenuItem
        Me.cMenu_Group = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAssignServerToGroup = New System.Windows.Forms.ToolStripMenuItem
        Me.EmptyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUnassignServerFromGroup = New System.Windows.Forms.ToolStripMenuItem
        Me.ServerInfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ConnectWithToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.cMenu_Connect_RDP = New System.Windows.Forms.ToolStripMenuItem
        Me.cMenu_Connect_SSMS = New System.Windows.Forms.ToolStripMenuItem
        Me.ProfilerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.cMenu_More = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuRepositoryConfiguration = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator
        Me.PropertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator
        Me.AddNewServerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ServerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GroupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteServerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.gMainPanel = New Ascend.Windows.Forms.GradientPanel
        Me.DlWindowTitle1 = New UCRepositoryWrapper.DLWindowTitle
        Me.LoadingCircle2 = New MRG.Controls.UI.LoadingCircle
        Me.btnAddServer = New UCRepositoryWrapper.DLAlphaButton
        Me.btnAddGroup = New UCRepositoryWrapper.DLAlphaButton
        Me.btnEditServer = New UCRepositoryWrapper.DLAlphaButton
        Me.btnDelete = New UCRepositoryWrapper.DLAlphaButton
        Me.DlAlphaButton2 = New UCRepositoryWrapper.DLAlphaButton
        Me.btnMore = New UCRepositoryWrapper.DLAlphaButton
        Me.btnZoomOut = New UCRepositoryWrapper.DLAlphaButton
        Me.btnZoomIn = New UCRepositoryWrapper.DLAlphaButton
        Me.DlAlphaButton1 = New UCRepositoryWrapper.DLAlphaButton
        Me.pSearchPanel = New System.Windows.Forms.Panel
        Me.lblSearch = New System.Windows.Forms.Label
        Me.txtSuperSearch = New System.Windows.Forms.TextBox
        Me.lblNumSearchResults = New System.Windows.Forms.Label
        Me.btnSearchNavigatePrev = New UCRepositoryWrapper.DLAlphaButton
        Me.btnSearchNavigateNext = New UCRepositoryWrapper.DLAlphaButton
        Me.TreeView1 = New UCRepositoryWrapper.DLTreeViewExtender
        Me.DlIntellisenseBox1 = New UCRepositoryWrapper.DLIntellisenseBox
        Me.gLoading = New MRG.Controls.UI.LoadingCircle
        Me.pProgressbarPanel = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.pbProgress = New System.Windows.Forms.ProgressBar
        Me.LoadingCircle1 = New MRG.Controls.UI.LoadingCircle
        Me.pLowerStats = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblStatsNumOfServers = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtMouseXY = New System.Windows.Forms.TextBox
        Me.DlWindowResizer1 = New UCRepositoryWrapper.DLWindowResizer
        Me.mnu_Repository_Main.SuspendLayout()
        Me.cMenu_Tree.SuspendLayout()
        Me.cMenu_More.SuspendLayout()
        Me.gMainPanel.SuspendLayout()
        Me.pSearchPanel.SuspendLayout()
        Me.pProgressbarPanel.SuspendLayout()
        Me.pLowerStats.SuspendLayout()
        Me.SuspendLayout()
        '
        'BackgroundWorker1_OnlineStatus
        '
        Me.BackgroundWorker1_OnlineStatus.WorkerSupportsCancellation = True
        '
        'BackgroundWorker2_VersionStatus
        '
        Me.BackgroundWorker2_VersionStatus.WorkerSupportsCancellation = True
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.Add("Server", CType(resources.GetObject("ImageList1.Server"), System.Drawing.Image))
        Me.ImageList1.Images.Add("Server_Opened", CType(resources.GetObject("ImageList1.Server_Opened"), System.Drawing.Image))
        Me.ImageList1.Images.Add("Server_Online", CType(resources.GetObject("ImageList1.Server_Online"), System.Drawing.Image))
        Me.ImageList1.Images.Add("Group", CType(resources.GetObject("ImageList1.Group"), System.Drawing.Image))
        Me.ImageList1.Images.Add("Group_Yellow", CType(resources.GetObject("ImageList1.Group_Yellow"), System.Drawing.Image))
        Me.ImageList1.Images.Add("Group_Green", CType(resources.GetObject("ImageList1.Group_Green"), System.Drawing.Image))
        Me.ImageList1.Images.Add("Group_Red", CType(resources.GetObject("ImageList1.Group_Red"), System.Drawing.Image))
        Me.ImageList1.Images.Add("Group_Auto", CType(resources.GetObject("ImageList1.Group_Auto"), System.Drawing.Image))
        '
        'mnu_Repository_Main
        '
        Me.mnu_Repository_Main.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMain_Reload, Me.ToolStripMenuItem1, Me.mnuMain_Configuration, Me.ToolStripMenuItem2, Me.mnuMain_Version_Disabled})
        Me.mnu_Repository_Main.Name = "mnu_Repository_Main"
        Me.mnu_Repository_Main.Size = New System.Drawing.Size(200, 82)
        '
        'mnuMain_Reload
        '
        Me.mnuMain_Reload.Name = "mnuMain_Reload"
        Me.mnuMain_Reload.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.mnuMain_Reload.Size = New System.Drawing.Size(199, 22)
        Me.mnuMain_Reload.Text = "&Reload"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(196, 6)
        '
        'mnuMain_Configuration
        '
        Me.mnuMain_Configuration.Name = "mnuMain_Configuration"
        Me.mnuMain_Configuration.Size = New System.Drawing.Size(199, 22)
        Me.mnuMain_Configuration.Text = "Repository &Configuration..."
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(196, 6)
        '
        'mnuMain_Version_Disabled
        '
        Me.mnuMain_Version_Disabled.Enabled = False
        Me.mnuMain_Version_Disabled.Name = "mnuMain_Version_Disabled"
        Me.mnuMain_Version_Disabled.Size = New System.Drawing.Size(199, 22)
        Me.mnuMain_Version_Disabled.Text = "Shared Repository"
        '
        'cMenu_Tree
        '
        Me.cMenu_Tree.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cMenu_Server, Me.cMenu_Group, Me.mnuAssignServerToGroup, Me.mnuUnassignServerFromGroup, Me.ServerInfoToolStripMenuItem, Me.ConnectWithToolStripMenuItem})
        Me.cMenu_Tree.Name = "cMenu_Tree"
        Me.cMenu_Tree.Size = New System.Drawing.Size(210, 136)
        '
        'cMenu_Server
        '
        Me.cMenu_Server.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.cMenu_Server.Name = "cMenu_Server"
        Me.cMenu_Server.Size = New System.Drawing.Size(209, 22)
        Me.cMenu_Server.Text = "Select Server"
        '
        'cMenu_Group
        '
        Me.cMenu_Group.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.cMenu_Group.Name = "cMenu_Group"
        Me.cMenu_Group.Size = New System.Drawing.Size(209, 22)
        Me.cMenu_Group.Text = "Select Group"
        '
        'mnuAssignServerToGroup
        '
        Me.mnuAssignServerToGroup.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EmptyToolStripMenuItem})
        Me.mnuAssignServerToGroup.Name = "mnuAssignServerToGroup"
        Me.mnuAssignServerToGroup.Size = New System.Drawing.Size(209, 22)
        Me.mnuAssignServerToGroup.Text = "Assign to Group"
        '
        'EmptyToolStripMenuItem
        '
        Me.EmptyToolStripMenuItem.Enabled = False
        Me.EmptyToolStripMenuItem.Name = "EmptyToolStripMenuItem"
        Me.EmptyToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.EmptyToolStripMenuItem.Text = "(Empty)"
        '
        'mnuUnassignServerFromGroup
        '
        Me.mnuUnassignServerFromGroup.Name = "mnuUnassignServerFromGroup"
        Me.mnuUnassignServerFromGroup.Size = New System.Drawing.Size(209, 22)
        Me.mnuUnassignServerFromGroup.Text = "Unassign from Group"
        '
        'ServerInfoToolStripMenuItem
        '
        Me.ServerInfoToolStripMenuItem.Name = "ServerInfoToolStripMenuItem"
        Me.ServerInfoToolStripMenuItem.Size = New System.Drawing.Size(209, 22)
        Me.ServerInfoToolStripMenuItem.Text = "Server Info..."
        '
        'ConnectWithToolStripMenuItem
        '
        Me.ConnectWithToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cMenu_Connect_RDP, Me.cMenu_Connect_SSMS, Me.ProfilerToolStripMenuItem})
        Me.ConnectWithToolStripMenuItem.Name = "ConnectWithToolStripMenuItem"
        Me.ConnectWithToolStripMenuItem.Size = New System.Drawing.Size(209, 22)
        Me.ConnectWithToolStripMenuItem.Text = "Connect With"
        '
        'cMenu_Connect_RDP
        '
        Me.cMenu_Connect_RDP.Name = "cMenu_Connect_RDP"
        Me.cMenu_Connect_RDP.Size = New System.Drawing.Size(230, 22)
        Me.cMenu_Connect_RDP.Text = "Remote Desktop"
        '
        'cMenu_Connect_SSMS
        '
        Me.cMenu_Connect_SSMS.Name = "cMenu_Connect_SSMS"
        Me.cMenu_Connect_SSMS.Size = New System.Drawing.Size(230, 22)
        Me.cMenu_Connect_SSMS.Text = "SQL Server Management Studio"
        '
        'ProfilerToolStripMenuItem
        '
        Me.ProfilerToolStripMenuItem.Name = "ProfilerToolStripMenuItem"
        Me.ProfilerToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.ProfilerToolStripMenuItem.Text = "SQL Profiler"
        '
        'cMenu_More
        '
        Me.cMenu_More.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRepositoryConfiguration, Me.ToolStripMenuItem3, Me.PropertiesToolStripMenuItem, Me.ToolStripMenuItem4, Me.AddNewServerToolStripMenuItem, Me.DeleteServerToolStripMenuItem})
        Me.cMenu_More.Name = "cMenu_More"
        Me.cMenu_More.Size = New System.Drawing.Size(220, 104)
        '
        'mnuRepositoryConfiguration
        '
        Me.mnuRepositoryConfiguration.Name = "mnuRepositoryConfiguration"
        Me.mnuRepositoryConfiguration.Size = New System.Drawing.Size(219, 22)
        Me.mnuRepositoryConfiguration.Text = "Repository Configuration..."
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(216, 6)
        '
        'PropertiesToolStripMenuItem
        '
        Me.PropertiesToolStripMenuItem.Name = "PropertiesToolStripMenuItem"
        Me.PropertiesToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.PropertiesToolStripMenuItem.Text = "Properties..."
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(216, 6)
        '
        'AddNewServerToolStripMenuItem
        '
        Me.AddNewServerToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ServerToolStripMenuItem, Me.GroupToolStripMenuItem})
        Me.AddNewServerToolStripMenuItem.Name = "AddNewServerToolStripMenuItem"
        Me.AddNewServerToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.AddNewServerToolStripMenuItem.Text = "Add New"
        '
        'ServerToolStripMenuItem
        '
        Me.ServerToolStripMenuItem.Name = "ServerToolStripMenuItem"
        Me.ServerToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ServerToolStripMenuItem.Text = "Server..."
        '
        'GroupToolStripMenuItem
        '
        Me.GroupToolStripMenuItem.Name = "GroupToolStripMenuItem"
        Me.GroupToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.GroupToolStripMenuItem.Text = "Group..."
        '
        'DeleteServerToolStripMenuItem
        '
        Me.DeleteServerToolStripMenuItem.Name = "DeleteServerToolStripMenuItem"
        Me.DeleteServerToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.DeleteServerToolStripMenuItem.Text = "Delete"
        '
        'gMainPanel
        '
        Me.gMainPanel.ContextMenuStrip = Me.cMenu_More
        Me.gMainPanel.Controls.Add(Me.gLoading)
        Me.gMainPanel.Controls.Add(Me.pProgressbarPanel)
        Me.gMainPanel.Controls.Add(Me.DlIntellisenseBox1)
        Me.gMainPanel.Controls.Add(Me.LoadingCircle2)
        Me.gMainPanel.Controls.Add(Me.DlWindowTitle1)
        Me.gMainPanel.Controls.Add(Me.btnAddServer)
        Me.gMainPanel.Controls.Add(Me.btnAddGroup)
        Me.gMainPanel.Controls.Add(Me.btnEditServer)
        Me.gMainPanel.Controls.Add(Me.btnDelete)
        Me.gMainPanel.Controls.Add(Me.DlAlphaButton2)
        Me.gMainPanel.Controls.Add(Me.btnMore)
        Me.gMainPanel.Controls.Add(Me.btnZoomOut)
        Me.gMainPanel.Controls.Add(Me.btnZoomIn)
        Me.gMainPanel.Controls.Add(Me.DlAlphaButton1)
        Me.gMainPanel.Controls.Add(Me.pSearchPanel)
        Me.gMainPanel.Controls.Add(Me.txtMouseXY)
        Me.gMainPanel.Controls.Add(Me.DlWindowResizer1)
        Me.gMainPanel.Controls.Add(Me.TreeView1)
        Me.gMainPanel.Controls.Add(Me.pLowerStats)
        Me.gMainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gMainPanel.GradientHighColor = System.Drawing.Color.White
        Me.gMainPanel.GradientLowColor = System.Drawing.Color.LightSteelBlue
        Me.gMainPanel.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.gMainPanel.Location = New System.Drawing.Point(0, 0)
        Me.gMainPanel.Name = "gMainPanel"
        Me.gMainPanel.Size = New System.Drawing.Size(380, 560)
        Me.gMainPanel.TabIndex = 0
        '
        'DlWindowTitle1
        '
        Me.DlWindowTitle1.AlphaAnimation = True
        Me.DlWindowTitle1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DlWindowTitle1.AnchorInParentWindow = True
        Me.DlWindowTitle1.BackColor = System.Drawing.Color.Transparent
        Me.DlWindowTitle1.CloseButtonVisible = True
        Me.DlWindowTitle1.ControlsAlphaLevel = 255
        Me.DlWindowTitle1.Curve = 8
        Me.DlWindowTitle1.DynamicIconSize = True
        Me.DlWindowTitle1.DynamicTitleSize = False
        Me.DlWindowTitle1.ExportIconToParentForm = False
        Me.DlWindowTitle1.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DlWindowTitle1.GradientHighColor = System.Drawing.Color.DimGray
        Me.DlWindowTitle1.GradientLowColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DlWindowTitle1.IconAutoBlackAndWhite = False
        Me.DlWindowTitle1.Icons3D = False
        Me.DlWindowTitle1.InheritParentTitle = True
        Me.DlWindowTitle1.IsDockingWindow = True
        Me.DlWindowTitle1.Location = New System.Drawing.Point(0, 0)
        Me.DlWindowTitle1.MaxButtonEnabled = True
        Me.DlWindowTitle1.MaxButtonVisible = False
        Me.DlWindowTitle1.MinButtonVisible = True
        Me.DlWindowTitle1.Moveable = True
        Me.DlWindowTitle1.Name = "DlWindowTitle1"
        Me.DlWindowTitle1.OverrideAutoEvent_Close = True
        Me.DlWindowTitle1.PanelAlphaLevel = 255
        Me.DlWindowTitle1.RenderMode = Ascend.Windows.Forms.RenderMode.Medium
        Me.DlWindowTitle1.ShadeButtonVisible = True
        Me.DlWindowTitle1.ShowBorder = False
        Me.DlWindowTitle1.Size = New System.Drawing.Size(380, 27)
        Me.DlWindowTitle1.TabIndex = 0
        Me.DlWindowTitle1.Title = "Server Repository"
        Me.DlWindowTitle1.TitleFont = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DlWindowTitle1.TitleForeColor = System.Drawing.Color.DarkBlue
        Me.DlWindowTitle1.TopMostPreview = False
        Me.DlWindowTitle1.WindowMenu = Me.mnu_Repository_Main
        Me.DlWindowTitle1.WindowMenuButtonVisible = True
        Me.DlWindowTitle1.WindowState = System.Windows.Forms.FormWindowState.Normal
        '
        'LoadingCircle2
        '
        Me.LoadingCircle2.Active = False
        Me.LoadingCircle2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LoadingCircle2.BackColor = System.Drawing.Color.Transparent
        Me.LoadingCircle2.InnerCircleRadius = 5
        Me.LoadingCircle2.Location = New System.Drawing.Point(250, 5)
        Me.LoadingCircle2.Name = "LoadingCircle2"
        Me.LoadingCircle2.OuterCircleRadius = 7
        Me.LoadingCircle2.RotationSpeed = 60
        Me.LoadingCircle2.Size = New System.Drawing.Size(18, 18)
        Me.LoadingCircle2.SpokeThickness = 2
        Me.LoadingCircle2.StylePreset = MRG.Controls.UI.LoadingCircle.StylePresets.Custom
        Me.LoadingCircle2.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.LoadingCircle2, "Checking server status and versions")
        Me.LoadingCircle2.Visible = False
        '
        'btnAddServer
        '
        Me.btnAddServer.AlphaMax = CType(255, Byte)
        Me.btnAddServer.AlphaMin = CType(190, Byte)
        Me.btnAddServer.AlphaToolTip = "Add a new server (Alt+A)"
        Me.btnAddServer.BackColor = System.Drawing.Color.Transparent
        Me.btnAddServer.BorderColor = New Ascend.BorderColor(System.Drawing.SystemColors.ActiveCaption)
        Me.btnAddServer.ButtonBorder = New Ascend.Border(1)
        Me.btnAddServer.ButtonFont = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddServer.ButtonForeColor = System.Drawing.Color.Black
        Me.btnAddServer.Caption = "+ Server"
        Me.btnAddServer.CornerRadius = New Ascend.CornerRadius(6)
        Me.btnAddServer.GradientHighColor = System.Drawing.Color.White
        Me.btnAddServer.GradientLowColor = System.Drawing.Color.Silver
        Me.btnAddServer.HighlightGradientHighColor = System.Drawing.Color.White
        Me.btnAddServer.HighlightGradientLowColor = System.Drawing.Color.DodgerBlue
        Me.btnAddServer.Location = New System.Drawing.Point(4, 31)
        Me.btnAddServer.Name = "btnAddServer"
        Me.btnAddServer.Size = New System.Drawing.Size(62, 26)
        Me.btnAddServer.TabIndex = 2
        '
        'btnAddGroup
        '
        Me.btnAddGroup.AlphaMax = CType(255, Byte)
        Me.btnAddGroup.AlphaMin = CType(190, Byte)
        Me.btnAddGroup.AlphaToolTip = "Add a new group (Alt+G)"
        Me.btnAddGroup.BackColor = System.Drawing.Color.Transparent
        Me.btnAddGroup.BorderColor = New Ascend.BorderColor(System.Drawing.SystemColors.ActiveCaption)
        Me.btnAddGroup.ButtonBorder = New Ascend.Border(1)
        Me.btnAddGroup.ButtonFont = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddGroup.ButtonForeColor = System.Drawing.Color.Black
        Me.btnAddGroup.Caption = "+ Group"
        Me.btnAddGroup.CornerRadius = New Ascend.CornerRadius(6)
        Me.btnAddGroup.GradientHighColor = System.Drawing.Color.White
        Me.btnAddGroup.GradientLowColor = System.Drawing.Color.Silver
        Me.btnAddGroup.HighlightGradientHighColor = System.Drawing.Color.White
        Me.btnAddGroup.HighlightGradientLowColor = System.Drawing.Color.DodgerBlue
        Me.btnAddGroup.Location = New System.Drawing.Point(69, 31)
        Me.btnAddGroup.Name = "btnAddGroup"
        Me.btnAddGroup.Size = New System.Drawing.Size(60, 26)
        Me.btnAddGroup.TabIndex = 3
        '
        'btnEditServer
        '
        Me.btnEditServer.AlphaMax = CType(255, Byte)
        Me.btnEditServer.AlphaMin = CType(190, Byte)
        Me.btnEditServer.AlphaToolTip = "Properties of the selected server or group"
        Me.btnEditServer.BackColor = System.Drawing.Color.Transparent
        Me.btnEditServer.BorderColor = New Ascend.BorderColor(System.Drawing.SystemColors.ActiveCaption)
        Me.btnEditServer.ButtonBorder = New Ascend.Border(1)
        Me.btnEditServer.ButtonFont = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEditServer.ButtonForeColor = System.Drawing.Color.Black
        Me.btnEditServer.Caption = "Edit"
        Me.btnEditServer.CornerRadius = New Ascend.CornerRadius(6)
        Me.btnEditServer.GradientHighColor = System.Drawing.Color.White
        Me.btnEditServer.GradientLowColor = System.Drawing.Color.Silver
        Me.btnEditServer.HighlightGradientHighColor = System.Drawing.Color.White
        Me.btnEditServer.HighlightGradientLowColor = System.Drawing.Color.DodgerBlue
        Me.btnEditServer.Location = New System.Drawing.Point(132, 31)
        Me.btnEditServer.Name = "btnEditServer"
        Me.btnEditServer.Size = New System.Drawing.Size(40, 26)
        Me.btnEditServer.TabIndex = 4
        '
        'btnDelete
        '
        Me.btnDelete.AlphaMax = CType(255, Byte)
        Me.btnDelete.AlphaMin = CType(190, Byte)
        Me.btnDelete.AlphaToolTip = "Delete the selected server or group"
        Me.btnDelete.BackColor = System.Drawing.Color.Transparent
        Me.btnDelete.BorderColor = New Ascend.BorderColor(System.Drawing.SystemColors.ActiveCaption)
        Me.btnDelete.ButtonBorder = New Ascend.Border(1)
        Me.btnDelete.ButtonFont = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDelete.ButtonForeColor = System.Drawing.Color.Black
        Me.btnDelete.Caption = "Delete"
        Me.btnDelete.CornerRadius = New Ascend.CornerRadius(6)
        Me.btnDelete.GradientHighColor = System.Drawing.Color.White
        Me.btnDelete.GradientLowColor = System.Drawing.Color.Silver
        Me.btnDelete.HighlightGradientHighColor = System.Drawing.Color.White
        Me.btnDelete.HighlightGradientLowColor = System.Drawing.Color.OrangeRed
        Me.btnDelete.Location = New System.Drawing.Point(175, 31)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(48, 26)
        Me.btnDelete.TabIndex = 5
        '
        'DlAlphaButton2
        '
        Me.DlAlphaButton2.AlphaMax = CType(255, Byte)
        Me.DlAlphaButton2.AlphaMin = CType(190, Byte)
        Me.DlAlphaButton2.AlphaToolTip = "Reload the repository"
        Me.DlAlphaButton2.BackColor = System.Drawing.Color.Transparent
        Me.DlAlphaButton2.BorderColor = New Ascend.BorderColor(System.Drawing.SystemColors.ActiveCaption)
        Me.DlAlphaButton2.ButtonBorder = New Ascend.Border(1)
        Me.DlAlphaButton2.ButtonFont = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DlAlphaButton2.ButtonForeColor = System.Drawing.Color.Black
        Me.DlAlphaButton2.Caption = "Reload"
        Me.DlAlphaButton2.CornerRadius = New Ascend.CornerRadius(6)
        Me.DlAlphaButton2.GradientHighColor = System.Drawing.Color.White
        Me.DlAlphaButton2.GradientLowColor = System.Drawing.Color.Silver
        Me.DlAlphaButton2.HighlightGradientHighColor = System.Drawing.Color.White
        Me.DlAlphaButton2.HighlightGradientLowColor = System.Drawing.Color.DodgerBlue
        Me.DlAlphaButton2.Location = New System.Drawing.Point(226, 31)
        Me.DlAlphaButton2.Name = "DlAlphaButton2"
        Me.DlAlphaButton2.Size = New System.Drawing.Size(52, 26)
        Me.DlAlphaButton2.TabIndex = 6
        '
        'btnMore
        '
        Me.btnMore.AlphaMax = CType(255, Byte)
        Me.btnMore.AlphaMin = CType(190, Byte)
        Me.btnMore.AlphaToolTip = "Repository configuration"
        Me.btnMore.BackColor = System.Drawing.Color.Transparent
        Me.btnMore.BorderColor = New Ascend.BorderColor(System.Drawing.SystemColors.ActiveCaption)
        Me.btnMore.ButtonBorder = New Ascend.Border(1)
        Me.btnMore.ButtonFont = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMore.ButtonForeColor = System.Drawing.Color.Black
        Me.btnMore.Caption = "Config"
        Me.btnMore.CornerRadius = New Ascend.CornerRadius(6)
        Me.btnMore.GradientHighColor = System.Drawing.Color.White
        Me.btnMore.GradientLowColor = System.Drawing.Color.Silver
        Me.btnMore.HighlightGradientHighColor = System.Drawing.Color.White
        Me.btnMore.HighlightGradientLowColor = System.Drawing.Color.DodgerBlue
        Me.btnMore.Location = New System.Drawing.Point(281, 31)
        Me.btnMore.Name = "btnMore"
        Me.btnMore.Size = New System.Drawing.Size(48, 26)
        Me.btnMore.TabIndex = 7
        '
        'btnZoomOut
        '
        Me.btnZoomOut.AlphaMax = CType(255, Byte)
        Me.btnZoomOut.AlphaMin = CType(190, Byte)
        Me.btnZoomOut.AlphaToolTip = "Smaller tree font"
        Me.btnZoomOut.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnZoomOut.BackColor = System.Drawing.Color.Transparent
        Me.btnZoomOut.BorderColor = New Ascend.BorderColor(System.Drawing.SystemColors.ActiveCaption)
        Me.btnZoomOut.ButtonBorder = New Ascend.Border(1)
        Me.btnZoomOut.ButtonFont = New System.Drawing.Font("Calibri", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnZoomOut.ButtonForeColor = System.Drawing.Color.Black
        Me.btnZoomOut.Caption = "-"
        Me.btnZoomOut.CornerRadius = New Ascend.CornerRadius(6)
        Me.btnZoomOut.GradientHighColor = System.Drawing.Color.White
        Me.btnZoomOut.GradientLowColor = System.Drawing.Color.Silver
        Me.btnZoomOut.Location = New System.Drawing.Point(332, 31)
        Me.btnZoomOut.Name = "btnZoomOut"
        Me.btnZoomOut.Size = New System.Drawing.Size(22, 26)
        Me.btnZoomOut.TabIndex = 8
        '
        'btnZoomIn
        '
        Me.btnZoomIn.AlphaMax = CType(255, Byte)
        Me.btnZoomIn.AlphaMin = CType(190, Byte)
        Me.btnZoomIn.AlphaToolTip = "Larger tree font"
        Me.btnZoomIn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnZoomIn.BackColor = System.Drawing.Color.Transparent
        Me.btnZoomIn.BorderColor = New Ascend.BorderColor(System.Drawing.SystemColors.ActiveCaption)
        Me.btnZoomIn.ButtonBorder = New Ascend.Border(1)
        Me.btnZoomIn.ButtonFont = New System.Drawing.Font("Calibri", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnZoomIn.ButtonForeColor = System.Drawing.Color.Black
        Me.btnZoomIn.Caption = "+"
        Me.btnZoomIn.CornerRadius = New Ascend.CornerRadius(6)
        Me.btnZoomIn.GradientHighColor = System.Drawing.Color.White
        Me.btnZoomIn.GradientLowColor = System.Drawing.Color.Silver
        Me.btnZoomIn.Location = New System.Drawing.Point(355, 31)
        Me.btnZoomIn.Name = "btnZoomIn"
        Me.btnZoomIn.Size = New System.Drawing.Size(22, 26)
        Me.btnZoomIn.TabIndex = 9
        '
        'DlAlphaButton1
        '
        Me.DlAlphaButton1.Caption = ""
        Me.DlAlphaButton1.Location = New System.Drawing.Point(4, 31)
        Me.DlAlphaButton1.Name = "DlAlphaButton1"
        Me.DlAlphaButton1.Size = New System.Drawing.Size(26, 26)
        Me.DlAlphaButton1.TabIndex = 10
        Me.DlAlphaButton1.Visible = False
        '
        'pSearchPanel
        '
        Me.pSearchPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pSearchPanel.BackColor = System.Drawing.Color.Transparent
        Me.pSearchPanel.Controls.Add(Me.lblSearch)
        Me.pSearchPanel.Controls.Add(Me.txtSuperSearch)
        Me.pSearchPanel.Controls.Add(Me.lblNumSearchResults)
        Me.pSearchPanel.Controls.Add(Me.btnSearchNavigatePrev)
        Me.pSearchPanel.Controls.Add(Me.btnSearchNavigateNext)
        Me.pSearchPanel.Location = New System.Drawing.Point(0, 60)
        Me.pSearchPanel.Name = "pSearchPanel"
        Me.pSearchPanel.Size = New System.Drawing.Size(380, 28)
        Me.pSearchPanel.TabIndex = 11
        '
        'lblSearch
        '
        Me.lblSearch.AutoSize = True
        Me.lblSearch.Location = New System.Drawing.Point(4, 7)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.Size = New System.Drawing.Size(44, 14)
        Me.lblSearch.TabIndex = 0
        Me.lblSearch.Text = "Search:"
        '
        'txtSuperSearch
        '
        Me.txtSuperSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSuperSearch.Location = New System.Drawing.Point(52, 4)
        Me.txtSuperSearch.Name = "txtSuperSearch"
        Me.txtSuperSearch.Size = New System.Drawing.Size(240, 22)
        Me.txtSuperSearch.TabIndex = 1
        Me.ToolTip2.SetToolTip(Me.txtSuperSearch, "Type and press Enter to find servers and groups (Shift+. next, Shift+, previous)")
        '
        'lblNumSearchResults
        '
        Me.lblNumSearchResults.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNumSearchResults.Location = New System.Drawing.Point(294, 7)
        Me.lblNumSearchResults.Name = "lblNumSearchResults"
        Me.lblNumSearchResults.Size = New System.Drawing.Size(32, 14)
        Me.lblNumSearchResults.TabIndex = 2
        Me.lblNumSearchResults.Text = ""
        Me.lblNumSearchResults.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSearchNavigatePrev
        '
        Me.btnSearchNavigatePrev.AlphaMax = CType(255, Byte)
        Me.btnSearchNavigatePrev.AlphaMin = CType(190, Byte)
        Me.btnSearchNavigatePrev.AlphaToolTip = "Previous result"
        Me.btnSearchNavigatePrev.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSearchNavigatePrev.BackColor = System.Drawing.Color.Transparent
        Me.btnSearchNavigatePrev.ButtonFont = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearchNavigatePrev.Caption = "<"
        Me.btnSearchNavigatePrev.CornerRadius = New Ascend.CornerRadius(4)
        Me.btnSearchNavigatePrev.Location = New System.Drawing.Point(328, 3)
        Me.btnSearchNavigatePrev.Name = "btnSearchNavigatePrev"
        Me.btnSearchNavigatePrev.Size = New System.Drawing.Size(22, 22)
        Me.btnSearchNavigatePrev.TabIndex = 3
        '
        'btnSearchNavigateNext
        '
        Me.btnSearchNavigateNext.AlphaMax = CType(255, Byte)
        Me.btnSearchNavigateNext.AlphaMin = CType(190, Byte)
        Me.btnSearchNavigateNext.AlphaToolTip = "Next result"
        Me.btnSearchNavigateNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSearchNavigateNext.BackColor = System.Drawing.Color.Transparent
        Me.btnSearchNavigateNext.ButtonFont = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearchNavigateNext.Caption = ">"
        Me.btnSearchNavigateNext.CornerRadius = New Ascend.CornerRadius(4)
        Me.btnSearchNavigateNext.Location = New System.Drawing.Point(353, 3)
        Me.btnSearchNavigateNext.Name = "btnSearchNavigateNext"
        Me.btnSearchNavigateNext.Size = New System.Drawing.Size(22, 22)
        Me.btnSearchNavigateNext.TabIndex = 4
        '
        'TreeView1
        '
        Me.TreeView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TreeView1.ContextMenuStrip = Me.cMenu_Tree
        Me.TreeView1.HideSelection = False
        Me.TreeView1.ImageKey = "Server"
        Me.TreeView1.ImageList = Me.ImageList1
        Me.TreeView1.Location = New System.Drawing.Point(4, 90)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageKey = "Server_Opened"
        Me.TreeView1.ShowNodeToolTips = True
        Me.TreeView1.Size = New System.Drawing.Size(372, 444)
        Me.TreeView1.TabIndex = 12
        '
        'DlIntellisenseBox1
        '
        Me.DlIntellisenseBox1.Location = New System.Drawing.Point(52, 88)
        Me.DlIntellisenseBox1.Name = "DlIntellisenseBox1"
        Me.DlIntellisenseBox1.Size = New System.Drawing.Size(214, 220)
        Me.DlIntellisenseBox1.TabIndex = 13
        Me.DlIntellisenseBox1.Visible = False
        '
        'gLoading
        '
        Me.gLoading.Active = False
        Me.gLoading.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.gLoading.BackColor = System.Drawing.Color.Transparent
        Me.gLoading.InnerCircleRadius = 10
        Me.gLoading.Location = New System.Drawing.Point(160, 250)
        Me.gLoading.Name = "gLoading"
        Me.gLoading.OuterCircleRadius = 20
        Me.gLoading.RotationSpeed = 80
        Me.gLoading.Size = New System.Drawing.Size(60, 60)
        Me.gLoading.SpokeThickness = 4
        Me.gLoading.StylePreset = MRG.Controls.UI.LoadingCircle.StylePresets.Custom
        Me.gLoading.TabIndex = 14
        Me.gLoading.Visible = False
        '
        'pProgressbarPanel
        '
        Me.pProgressbarPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pProgressbarPanel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pProgressbarPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pProgressbarPanel.Controls.Add(Me.LoadingCircle1)
        Me.pProgressbarPanel.Controls.Add(Me.Label3)
        Me.pProgressbarPanel.Controls.Add(Me.pbProgress)
        Me.pProgressbarPanel.Location = New System.Drawing.Point(4, 470)
        Me.pProgressbarPanel.Name = "pProgressbarPanel"
        Me.pProgressbarPanel.Size = New System.Drawing.Size(372, 62)
        Me.pProgressbarPanel.TabIndex = 15
        Me.pProgressbarPanel.Visible = False
        '
        'LoadingCircle1
        '
        Me.LoadingCircle1.Active = True
        Me.LoadingCircle1.InnerCircleRadius = 6
        Me.LoadingCircle1.Location = New System.Drawing.Point(4, 4)
        Me.LoadingCircle1.Name = "LoadingCircle1"
        Me.LoadingCircle1.OuterCircleRadius = 10
        Me.LoadingCircle1.RotationSpeed = 80
        Me.LoadingCircle1.Size = New System.Drawing.Size(24, 24)
        Me.LoadingCircle1.SpokeThickness = 2
        Me.LoadingCircle1.StylePreset = MRG.Controls.UI.LoadingCircle.StylePresets.Custom
        Me.LoadingCircle1.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(32, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(180, 14)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Deploying the repository database..."
        '
        'pbProgress
        '
        Me.pbProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbProgress.Location = New System.Drawing.Point(4, 34)
        Me.pbProgress.Maximum = 100
        Me.pbProgress.Minimum = 0
        Me.pbProgress.Name = "pbProgress"
        Me.pbProgress.Size = New System.Drawing.Size(362, 20)
        Me.pbProgress.TabIndex = 2
        '
        'pLowerStats
        '
        Me.pLowerStats.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pLowerStats.BackColor = System.Drawing.Color.Transparent
        Me.pLowerStats.Controls.Add(Me.Label2)
        Me.pLowerStats.Controls.Add(Me.lblStatsNumOfServers)
        Me.pLowerStats.Controls.Add(Me.Label5)
        Me.pLowerStats.Location = New System.Drawing.Point(0, 536)
        Me.pLowerStats.Name = "pLowerStats"
        Me.pLowerStats.Size = New System.Drawing.Size(360, 22)
        Me.pLowerStats.TabIndex = 16
        Me.pLowerStats.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 14)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Servers:"
        '
        'lblStatsNumOfServers
        '
        Me.lblStatsNumOfServers.AutoSize = True
        Me.lblStatsNumOfServers.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatsNumOfServers.Location = New System.Drawing.Point(56, 4)
        Me.lblStatsNumOfServers.Name = "lblStatsNumOfServers"
        Me.lblStatsNumOfServers.Size = New System.Drawing.Size(14, 14)
        Me.lblStatsNumOfServers.TabIndex = 1
        Me.lblStatsNumOfServers.Text = "0"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(80, 4)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(90, 14)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "in the repository"
        '
        'txtMouseXY
        '
        Me.txtMouseXY.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtMouseXY.Location = New System.Drawing.Point(200, 536)
        Me.txtMouseXY.Name = "txtMouseXY"
        Me.txtMouseXY.ReadOnly = True
        Me.txtMouseXY.Size = New System.Drawing.Size(60, 22)
        Me.txtMouseXY.TabIndex = 17
        Me.txtMouseXY.Visible = False
        '
        'DlWindowResizer1
        '
        Me.DlWindowResizer1.AnchorInParentWindow = True
        Me.DlWindowResizer1.BackColor = System.Drawing.Color.Transparent
        Me.DlWindowResizer1.Location = New System.Drawing.Point(361, 540)
        Me.DlWindowResizer1.Name = "DlWindowResizer1"
        Me.DlWindowResizer1.Size = New System.Drawing.Size(19, 20)
        Me.DlWindowResizer1.TabIndex = 18
        '
        'UCRepository
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.gMainPanel)
        Me.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "UCRepository"
        Me.Size = New System.Drawing.Size(380, 560)
        Me.mnu_Repository_Main.ResumeLayout(False)
        Me.cMenu_Tree.ResumeLayout(False)
        Me.cMenu_More.ResumeLayout(False)
        Me.pSearchPanel.ResumeLayout(False)
        Me.pSearchPanel.PerformLayout()
        Me.pProgressbarPanel.ResumeLayout(False)
        Me.pProgressbarPanel.PerformLayout()
        Me.pLowerStats.ResumeLayout(False)
        Me.pLowerStats.PerformLayout()
        Me.gMainPanel.ResumeLayout(False)
        Me.gMainPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Thread_DTLoader As System.ComponentModel.BackgroundWorker
    Friend WithEvents mnu_Repository_Main As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuMain_Reload As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DlWindowTitle1 As UCRepositoryWrapper.DLWindowTitle
    Friend WithEvents BackgroundWorker1_OnlineStatus As System.ComponentModel.BackgroundWorker
    Friend WithEvents cMenu_Tree As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cMenu_Server As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMenu_Group As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents DlWindowResizer1 As UCRepositoryWrapper.DLWindowResizer
    Friend WithEvents pSearchPanel As System.Windows.Forms.Panel
    Friend WithEvents lblSearch As System.Windows.Forms.Label
    Friend WithEvents txtSuperSearch As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip2 As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents gLoading As MRG.Controls.UI.LoadingCircle
    Friend WithEvents btnDelete As UCRepositoryWrapper.DLAlphaButton
    Friend WithEvents btnEditServer As UCRepositoryWrapper.DLAlphaButton
    Friend WithEvents DlAlphaButton2 As UCRepositoryWrapper.DLAlphaButton
    Friend WithEvents btnMore As UCRepositoryWrapper.DLAlphaButton
    Private WithEvents gMainPanel As Ascend.Windows.Forms.GradientPanel
    Friend WithEvents cMenu_More As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuRepositoryConfiguration As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PropertiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AddNewServerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteServerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ServerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblNumSearchResults As System.Windows.Forms.Label
    Friend WithEvents btnSearchNavigateNext As UCRepositoryWrapper.DLAlphaButton
    Friend WithEvents btnSearchNavigatePrev As UCRepositoryWrapper.DLAlphaButton
    Friend WithEvents TreeView1 As UCRepositoryWrapper.DLTreeViewExtender
    Friend WithEvents txtMouseXY As System.Windows.Forms.TextBox
    Friend WithEvents DlIntellisenseBox1 As UCRepositoryWrapper.DLIntellisenseBox
    Friend WithEvents pLowerStats As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblStatsNumOfServers As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents DlAlphaButton1 As UCRepositoryWrapper.DLAlphaButton
    Friend WithEvents btnAddGroup As UCRepositoryWrapper.DLAlphaButton
    Friend WithEvents mnuAssignServerToGroup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EmptyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUnassignServerFromGroup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuMain_Configuration As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pProgressbarPanel As System.Windows.Forms.Panel
    Friend WithEvents pbProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents LoadingCircle1 As MRG.Controls.UI.LoadingCircle
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnZoomIn As UCRepositoryWrapper.DLAlphaButton
    Friend WithEvents btnZoomOut As UCRepositoryWrapper.DLAlphaButton
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuMain_Version_Disabled As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadingCircle2 As MRG.Controls.UI.LoadingCircle
    Friend WithEvents btnAddServer As UCRepositoryWrapper.DLAlphaButton
    Friend WithEvents BackgroundWorker2_VersionStatus As System.ComponentModel.BackgroundWorker
    Friend WithEvents ServerInfoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConnectWithToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
