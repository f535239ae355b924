' Declares the main form's controls and the private state its other partial-class code shares:
' refresh-in-progress flags, auto-scroll and window-state memory, a server-time baseline paired
' with a stopwatch, a list of suppressed source names, and settings-derived values.
Imports GalteZa
Imports GalteZa.Effects

Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents log_id As System.Windows.Forms.ColumnHeader
    Friend WithEvents cMenu_RTViewer As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ClearToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMenu_Tree As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RefreshListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyMessageToClipboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnConfig_Save As System.Windows.Forms.Button
    Friend WithEvents GroupConfigExplorer As System.Windows.Forms.GroupBox
    Friend WithEvents GroupConfigRealtime As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents CopyToClipboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBoxConfigServer As System.Windows.Forms.GroupBox

    ''' <summary>
    ''' WithEvents lets Handles clauses in this class receive this object's events; it is built from
    ''' the running application's version string each time the form is constructed.
    ''' </summary>
    Private WithEvents ver As New DLUpdater(Application.ProductVersion)
    Private IsUpgradeAvailable As Boolean = False
    ''' <summary>
    ''' Both refresh flags start False, so a fresh form reports no refresh of log data or tree in
    ''' progress.
    ''' </summary>
    Private bIsRefreshing_LogData As Boolean = False
    Private bIsRefreshing_Tree As Boolean = False
    Private bAutoScroll As Boolean = True
    Private LastState As FormWindowState = FormWindowState.Normal

    Private FX As New DLEffects
    ''' <summary>
    ''' A time-only VB date literal carries the date 1/1/0001, so this starts equal to
    ''' DateTime.MinValue; the stopwatch below is created stopped and measures nothing until
    ''' started.
    ''' </summary>
    Private LastServerTime As DateTime = #12:00:00 AM#
    Private LastServerTimeSW As New Stopwatch
    Private SuppressedSources As New List(Of String)

    Private bFirstConfigLoad As Boolean = True
    ''' <summary>
    ''' Starts True, with BetaExpiresInDays at -1, until other code assigns them.
    ''' </summary>
    Private IsTrialExpired As Boolean = True
    Private BetaExpiresInDays As Integer = -1
    ''' <summary>
    ''' Read from application settings once, when the form instance is created, so later changes to
    ''' that setting do not reach this field.
    ''' </summary>
    Private CheckString As String = My.Settings.BetaString.ToString

    ''' <summary>
    ''' Field initializers run before this body, so ver, FX and CheckString already exist when
    ''' InitializeComponent is called; the Friend WithEvents control fields stay Nothing until
    ''' assigned.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Friend WithEvents txtCurrentInterval As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents AutoScrollListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBoxConfigGeneral As System.Windows.Forms.GroupBox
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents cMenu_Tray As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RestoreToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblVersionInfo As System.Windows.Forms.Label
    Friend WithEvents mnuHighlightSelectedSource As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents Label9 As System.Windows.Forms.Label

End Class
