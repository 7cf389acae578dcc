' A Windows Forms window whose designer region declares its menu, tab pages, data grids, list
' views and status bar, plus form-level state for downloads and database editing. The constructor
' builds the controls and then hooks the form's message filter into the application's message
' loop. Dispose releases the designer's component container before handing off to the base form.
' Below the designer region are parallel one-slot arrays of page and file downloaders with aborted
' and paused flags, one lock object per flag array plus a general lock, fixed status and label
' strings, and four flags that start as True.
Partial Public Class Form_Data
    Inherits System.Windows.Forms.Form

#Region "Form Designer"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' _MessageFilter is created by its field initializer, which VB runs right after
        ' MyBase.New, so it is non-null here. AddMessageFilter installs it for the whole
        ' application thread, so it sees messages bound for every window on that thread, not only
        ' this form.
        Application.AddMessageFilter(_MessageFilter)
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only on an explicit Dispose call, and False when the finalizer calls
        ' this. So the managed components are released only in the True case.
        If disposing Then
            ' components stays Nothing when the designer placed nothing that needs the container,
            ' so the guard avoids a NullReferenceException.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form is disposed in every case, whatever the value of disposing, so the
        ' controls and window handle are always released.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem_File As System.Windows.Forms.MenuItem
    Friend WithEvents Panel_Sites As System.Windows.Forms.Panel
    Friend WithEvents DataGrid_Sites As System.Windows.Forms.DataGrid
    Friend WithEvents Panel_Links As System.Windows.Forms.Panel
    Friend WithEvents DataGrid_Links As System.Windows.Forms.DataGrid
    Friend WithEvents Panel_Errors As System.Windows.Forms.Panel
    Friend WithEvents DataGrid_Errors As System.Windows.Forms.DataGrid
    Friend WithEvents TabControl_Data As System.Windows.Forms.TabControl
    Friend WithEvents MenuItem_Tools As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Options As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Exit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Run_Search As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Empty_01 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Empty_02 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Save As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Launch As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Abort As System.Windows.Forms.MenuItem
    Friend WithEvents Col_Status As System.Windows.Forms.ColumnHeader
    Friend WithEvents StatusBarPanel_Downloads As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Col_Errors As System.Windows.Forms.ColumnHeader
    Friend WithEvents Col_Found As System.Windows.Forms.ColumnHeader
    Friend WithEvents DataGridTableStyle1 As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents Col_TotalLevels As System.Windows.Forms.ColumnHeader
    Friend WithEvents Col_Levels As System.Windows.Forms.ColumnHeader
    Friend WithEvents Col_Site As System.Windows.Forms.ColumnHeader
    Friend WithEvents TabPage_Downloads As System.Windows.Forms.TabPage
    Friend WithEvents StatusBarPanel_Objects As System.Windows.Forms.StatusBarPanel
    Friend WithEvents DataGridTextBoxColumn1 As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents StatusBarPanel_Message As System.Windows.Forms.StatusBarPanel
    Friend WithEvents TabPage_Errors As System.Windows.Forms.TabPage
    Friend WithEvents TabPage_Links As System.Windows.Forms.TabPage
    Friend WithEvents TabPage_Sites As System.Windows.Forms.TabPage
    Friend WithEvents Button_Remove_All As System.Windows.Forms.Button
    Friend WithEvents TextBox_Expression As System.Windows.Forms.TextBox
    Friend WithEvents MenuItem_Clear_Errors As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Optimize_Database As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Empty_03 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel_DatagridSearch As System.Windows.Forms.Panel
    Friend WithEvents MenuItem_Import_Database As System.Windows.Forms.MenuItem
    Friend WithEvents Button_Search As System.Windows.Forms.Button
    Friend WithEvents MenuItem_Empty_05 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel_Search As System.Windows.Forms.Panel
    Friend WithEvents MenuItem_Autofit_Columns As System.Windows.Forms.MenuItem
    Friend WithEvents Col_CurrentItem As System.Windows.Forms.ColumnHeader
    Friend WithEvents Col_TotalItems As System.Windows.Forms.ColumnHeader
    Friend WithEvents MenuItem_Download_Search_Results As System.Windows.Forms.MenuItem
    Friend WithEvents ListView_PageDownloads As System.Windows.Forms.ListView
    Friend WithEvents Splitter_Search As System.Windows.Forms.Splitter
    Friend WithEvents Panel_PageDownloads As System.Windows.Forms.Panel
    Friend WithEvents TextBox_LinkPatternToFollow As System.Windows.Forms.TextBox
    Friend WithEvents DataGrid_Search As System.Windows.Forms.DataGrid
    Friend WithEvents Panel_Download As System.Windows.Forms.Panel
    Friend WithEvents TextBox_LinkPatternToFind As System.Windows.Forms.TextBox
    Friend WithEvents Button_Add As System.Windows.Forms.Button
    Friend WithEvents Splitter_Downloads As System.Windows.Forms.Splitter
    Friend WithEvents ListView_FileDownloads As System.Windows.Forms.ListView
    Friend WithEvents Label_Txt_LevelsToSeek As System.Windows.Forms.Label
    Friend WithEvents Col_File As System.Windows.Forms.ColumnHeader
    Friend WithEvents NumericUpDown_LevelsToSeek As System.Windows.Forms.NumericUpDown
    Friend WithEvents Col_TotalFiles As System.Windows.Forms.ColumnHeader
    Friend WithEvents Col_CurrentFile As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label_Txt_LinkStyleToFind As System.Windows.Forms.Label
    Friend WithEvents Label_Txt_LinkStyleToFollow As System.Windows.Forms.Label
    Friend WithEvents Label_Txt_Address As System.Windows.Forms.Label
    Friend WithEvents TextBox_Address As System.Windows.Forms.TextBox
    Friend WithEvents Splitter_Sites As System.Windows.Forms.Splitter
    Friend WithEvents Panel_SiteDatagrid As System.Windows.Forms.Panel
    Friend WithEvents Panel_SiteEdit As System.Windows.Forms.Panel
    Friend WithEvents StatusBar As System.Windows.Forms.StatusBar
    Friend WithEvents TabPage_Search As System.Windows.Forms.TabPage
    Friend WithEvents MenuItem_Empty_04 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Abort_All As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Revert As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_About As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Remove As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Edit As System.Windows.Forms.MenuItem
#End Region

    ' Declarations
    Private _XmlDatabase As XmlDatabase
    Private _ProgramSettings As ProgramSettings
    Private DatabaseEdit As Boolean
    ''' <summary>
    ''' The ErrorProvider is created together with the form, so there is one instance per window and
    ''' it is ready before InitializeComponent runs.
    ''' </summary>
    Private _ErrorProvider As New ErrorProvider
    ' Constants
    Private Const HTTP As String = "http://"
    ''' <summary>
    ''' The string is the same text a DataGrid shows by default for a DBNull cell, so grid text can
    ''' be compared against it to spot empty values.
    ''' </summary>
    Private Const DG_NULL As String = "(null)"

    Private IsReady As Boolean
    Private CurrentDownloads As Integer
    Private CurrentUpdates As Integer
    ''' <summary>
    ''' In VB the (0) gives the upper bound, so each of these six arrays starts with exactly one
    ''' element, at index 0. A downloader slot and its aborted and paused flags share the same index
    ''' across the arrays.
    ''' </summary>
    Private _PageDownloader(0) As PageDownloader
    Private _FileDownloader(0) As FileDownloader
    Private PD_Aborted(0) As Boolean
    Private FD_Aborted(0) As Boolean
    Private PD_Paused(0) As Boolean
    Private FD_Paused(0) As Boolean
    ''' <summary>
    ''' These strings are fixed display texts for a download's state and for the matching pause or
    ''' resume action. Code that compares against them must use these constants and not copies of
    ''' the literals.
    ''' </summary>
    Private Const STATUS_ACTIVE As String = "Active"
    Private Const STATUS_PAUSED As String = "Paused"
    Private Const RESUME_DOWNLOAD As String = "Resume download"
    Private Const PAUSE_DOWNLOAD As String = "Pause download"
    Private SiteSelectedIndex As Integer
    ''' <summary>
    ''' There is a separate lock object for each flag array, so locking one array does not block
    ''' access to the others. Code that touches more than one array under several locks must always
    ''' take them in the same order, or two threads can deadlock.
    ''' </summary>
    Private lockPD_Aborted As Object = New Object
    Private lockFD_Aborted As Object = New Object
    Private lockPD_Paused As Object = New Object
    Private lockFD_Paused As Object = New Object
    Private Lock As Object = New Object
    Private SaveAndExit As Boolean
    Private DBLoading As Boolean
    ''' <summary>
    ''' It is Public and created when the form is constructed. The constructor registers this exact
    ''' instance, so replacing the field afterwards would not change which filter the application
    ''' calls.
    ''' </summary>
    Public _MessageFilter As New MessageFilter
    Private Const DOWNLOADS As String = " downloads"
    Private Const READY As String = "Ready"
    Private Const REMOVING As String = "Removing"
    ''' <summary>
    ''' All four flags start as True, so the form begins in the state where no tab's data is waiting
    ''' to be recalculated.
    ''' </summary>
    Private SitesCalculated As Boolean = True
    Private ErrorsCalculated As Boolean = True
    Private LinksCalculated As Boolean = True
    Private SearchCalculated As Boolean = True

    End Class
