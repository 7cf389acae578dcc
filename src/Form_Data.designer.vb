Partial Class Form_Data
    Inherits System.Windows.Forms.Form

    Friend WithEvents Col_FileErrors As System.Windows.Forms.ColumnHeader
    Friend WithEvents Col_FileStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenu_ListviewPageDownloads As System.Windows.Forms.ContextMenu
    Friend WithEvents ContextMenu_ListviewFileDownloads As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem_AbortFileDownload As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_AbortAllFileDownloads As System.Windows.Forms.MenuItem
    Friend WithEvents TabPage_FileErrors As System.Windows.Forms.TabPage
    Friend WithEvents Panel_FileErrors As System.Windows.Forms.Panel
    Friend WithEvents ListView_FileErrors As System.Windows.Forms.ListView
    Friend WithEvents Col_Error As System.Windows.Forms.ColumnHeader
    Friend WithEvents Col_ErrorFile As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenu_ListviewFileErrors As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem_Clear_File_Errors As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Copy As System.Windows.Forms.MenuItem
    Friend WithEvents Col_HitCount As System.Windows.Forms.ColumnHeader
    Friend WithEvents RadioButton_New_Result_Group As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_Search_Within_Results As System.Windows.Forms.RadioButton
    Friend WithEvents Label_Search_Method As System.Windows.Forms.Label
    Friend WithEvents Label_Txt_Search_For As System.Windows.Forms.Label
    Friend WithEvents HelpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents MenuItem_Abort_And_Update As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Help_Help As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Help As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Empty_06 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Empty_07 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_License As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPauseResumePageDownload As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPauseResumeFileDownload As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemEmpty As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemEmpty01 As System.Windows.Forms.MenuItem
End Class
