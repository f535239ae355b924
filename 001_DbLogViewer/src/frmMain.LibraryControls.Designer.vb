Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblServerStatsLastSyncInfo As Label
    Friend WithEvents PanelDebugConsole As Panel
    Friend WithEvents DlDebugConsole1 As DLDebugConsole
    Friend WithEvents lnkExploreHistoryModify As LinkLabel
    Friend WithEvents lblExploreHistoryDaysLabel As Label
    Friend WithEvents ContactLinks1 As QuadeLio.ContactLinks
    Friend WithEvents lblBetaExpiredMessage As Label
    Friend WithEvents btnHelpMe_Clone1 As DLAlphaButton
    Friend WithEvents UcServerInfo1 As ucServerInfo
    Friend WithEvents PictureBox2 As PictureBox
End Class
