Partial Public Class Form_Data
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form_Data))
        Me.MainMenu = New System.Windows.Forms.MainMenu
        Me.MenuItem_File = New System.Windows.Forms.MenuItem
        Me.MenuItem_Revert = New System.Windows.Forms.MenuItem
        Me.MenuItem_Empty_04 = New System.Windows.Forms.MenuItem
        Me.MenuItem_Import_Database = New System.Windows.Forms.MenuItem
        Me.MenuItem_Save = New System.Windows.Forms.MenuItem
        Me.MenuItem_Empty_02 = New System.Windows.Forms.MenuItem
        Me.MenuItem_Exit = New System.Windows.Forms.MenuItem
        Me.MenuItem_Edit = New System.Windows.Forms.MenuItem
        Me.MenuItem_Autofit_Columns = New System.Windows.Forms.MenuItem
        Me.MenuItem_Empty_05 = New System.Windows.Forms.MenuItem
        Me.MenuItem_Clear_Errors = New System.Windows.Forms.MenuItem
        Me.MenuItem_Remove = New System.Windows.Forms.MenuItem
        Me.MenuItem_Tools = New System.Windows.Forms.MenuItem
        Me.MenuItem_Run_Search = New System.Windows.Forms.MenuItem
        Me.MenuItem_Launch = New System.Windows.Forms.MenuItem
        Me.MenuItem_Download_Search_Results = New System.Windows.Forms.MenuItem
        Me.MenuItem_Empty_01 = New System.Windows.Forms.MenuItem
        Me.MenuItem_Optimize_Database = New System.Windows.Forms.MenuItem
        Me.MenuItem_Empty_03 = New System.Windows.Forms.MenuItem
        Me.MenuItem_Options = New System.Windows.Forms.MenuItem
        Me.MenuItem_Help_Help = New System.Windows.Forms.MenuItem
        Me.MenuItem_About = New System.Windows.Forms.MenuItem
        Me.MenuItem_Empty_06 = New System.Windows.Forms.MenuItem
        Me.MenuItem_Help = New System.Windows.Forms.MenuItem
        Me.MenuItem_Empty_07 = New System.Windows.Forms.MenuItem
        Me.MenuItem_License = New System.Windows.Forms.MenuItem
        Me.TabPage_Sites = New System.Windows.Forms.TabPage
        Me.Panel_Sites = New System.Windows.Forms.Panel
        Me.Panel_SiteDatagrid = New System.Windows.Forms.Panel
        Me.DataGrid_Sites = New System.Windows.Forms.DataGrid
        Me.DataGridTableStyle1 = New System.Windows.Forms.DataGridTableStyle
        Me.DataGridTextBoxColumn1 = New System.Windows.Forms.DataGridTextBoxColumn
        Me.Splitter_Sites = New System.Windows.Forms.Splitter
        Me.Panel_SiteEdit = New System.Windows.Forms.Panel
        Me.Button_Add = New System.Windows.Forms.Button
        Me.Label_Txt_LevelsToSeek = New System.Windows.Forms.Label
        Me.NumericUpDown_LevelsToSeek = New System.Windows.Forms.NumericUpDown
        Me.Label_Txt_LinkStyleToFind = New System.Windows.Forms.Label
        Me.Label_Txt_LinkStyleToFollow = New System.Windows.Forms.Label
        Me.Label_Txt_Address = New System.Windows.Forms.Label
        Me.TextBox_LinkPatternToFind = New System.Windows.Forms.TextBox
        Me.TextBox_LinkPatternToFollow = New System.Windows.Forms.TextBox
        Me.TextBox_Address = New System.Windows.Forms.TextBox
        Me.TabPage_Links = New System.Windows.Forms.TabPage
        Me.Panel_Links = New System.Windows.Forms.Panel
        Me.DataGrid_Links = New System.Windows.Forms.DataGrid
        Me.TabPage_Errors = New System.Windows.Forms.TabPage
        Me.Panel_Errors = New System.Windows.Forms.Panel
        Me.DataGrid_Errors = New System.Windows.Forms.DataGrid
        Me.TabControl_Data = New System.Windows.Forms.TabControl
        Me.TabPage_FileErrors = New System.Windows.Forms.TabPage
        Me.Panel_FileErrors = New System.Windows.Forms.Panel
        Me.ListView_FileErrors = New System.Windows.Forms.ListView
        Me.Col_ErrorFile = New System.Windows.Forms.ColumnHeader
        Me.Col_Error = New System.Windows.Forms.ColumnHeader
        Me.ContextMenu_ListviewFileErrors = New System.Windows.Forms.ContextMenu
        Me.MenuItem_Clear_File_Errors = New System.Windows.Forms.MenuItem
        Me.MenuItem_Copy = New System.Windows.Forms.MenuItem
        Me.TabPage_Search = New System.Windows.Forms.TabPage
        Me.Panel_DatagridSearch = New System.Windows.Forms.Panel
        Me.DataGrid_Search = New System.Windows.Forms.DataGrid
        Me.Splitter_Search = New System.Windows.Forms.Splitter
        Me.Panel_Search = New System.Windows.Forms.Panel
        Me.Label_Search_Method = New System.Windows.Forms.Label
        Me.RadioButton_Search_Within_Results = New System.Windows.Forms.RadioButton
        Me.RadioButton_New_Result_Group = New System.Windows.Forms.RadioButton
        Me.Button_Remove_All = New System.Windows.Forms.Button
        Me.Button_Search = New System.Windows.Forms.Button
        Me.Label_Txt_Search_For = New System.Windows.Forms.Label
        Me.TextBox_Expression = New System.Windows.Forms.TextBox
        Me.TabPage_Downloads = New System.Windows.Forms.TabPage
        Me.Panel_Download = New System.Windows.Forms.Panel
        Me.ListView_FileDownloads = New System.Windows.Forms.ListView
        Me.Col_File = New System.Windows.Forms.ColumnHeader
        Me.Col_CurrentFile = New System.Windows.Forms.ColumnHeader
        Me.Col_TotalFiles = New System.Windows.Forms.ColumnHeader
        Me.Col_FileErrors = New System.Windows.Forms.ColumnHeader
        Me.Col_FileStatus = New System.Windows.Forms.ColumnHeader
        Me.ContextMenu_ListviewFileDownloads = New System.Windows.Forms.ContextMenu
        Me.MenuItem_AbortAllFileDownloads = New System.Windows.Forms.MenuItem
        Me.MenuItem_AbortFileDownload = New System.Windows.Forms.MenuItem
        Me.MenuItemEmpty01 = New System.Windows.Forms.MenuItem
        Me.MenuItemPauseResumeFileDownload = New System.Windows.Forms.MenuItem
        Me.Splitter_Downloads = New System.Windows.Forms.Splitter
        Me.Panel_PageDownloads = New System.Windows.Forms.Panel
        Me.ListView_PageDownloads = New System.Windows.Forms.ListView
        Me.Col_Site = New System.Windows.Forms.ColumnHeader
        Me.Col_Levels = New System.Windows.Forms.ColumnHeader
        Me.Col_TotalLevels = New System.Windows.Forms.ColumnHeader
        Me.Col_CurrentItem = New System.Windows.Forms.ColumnHeader
        Me.Col_TotalItems = New System.Windows.Forms.ColumnHeader
        Me.Col_Found = New System.Windows.Forms.ColumnHeader
        Me.Col_Errors = New System.Windows.Forms.ColumnHeader
        Me.Col_HitCount = New System.Windows.Forms.ColumnHeader
        Me.Col_Status = New System.Windows.Forms.ColumnHeader
        Me.ContextMenu_ListviewPageDownloads = New System.Windows.Forms.ContextMenu
        Me.MenuItem_Abort_All = New System.Windows.Forms.MenuItem
        Me.MenuItem_Abort = New System.Windows.Forms.MenuItem
        Me.MenuItem_Abort_And_Update = New System.Windows.Forms.MenuItem
        Me.MenuItemEmpty = New System.Windows.Forms.MenuItem
        Me.MenuItemPauseResumePageDownload = New System.Windows.Forms.MenuItem
        Me.StatusBar = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel_Message = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel_Objects = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel_Downloads = New System.Windows.Forms.StatusBarPanel
        Me.HelpProvider = New System.Windows.Forms.HelpProvider
        Me.TabPage_Sites.SuspendLayout()
        Me.Panel_Sites.SuspendLayout()
        Me.Panel_SiteDatagrid.SuspendLayout()
        CType(Me.DataGrid_Sites, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_SiteEdit.SuspendLayout()
        CType(Me.NumericUpDown_LevelsToSeek, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_Links.SuspendLayout()
        Me.Panel_Links.SuspendLayout()
        CType(Me.DataGrid_Links, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_Errors.SuspendLayout()
        Me.Panel_Errors.SuspendLayout()
        CType(Me.DataGrid_Errors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl_Data.SuspendLayout()
        Me.TabPage_FileErrors.SuspendLayout()
        Me.Panel_FileErrors.SuspendLayout()
        Me.TabPage_Search.SuspendLayout()
        Me.Panel_DatagridSearch.SuspendLayout()
        CType(Me.DataGrid_Search, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Search.SuspendLayout()
        Me.TabPage_Downloads.SuspendLayout()
        Me.Panel_Download.SuspendLayout()
        Me.Panel_PageDownloads.SuspendLayout()
        CType(Me.StatusBarPanel_Message, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel_Objects, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel_Downloads, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu
        '
        Me.MainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_File, Me.MenuItem_Edit, Me.MenuItem_Tools, Me.MenuItem_Help_Help})
        '
        'MenuItem_File
        '
        Me.MenuItem_File.Index = 0
        Me.MenuItem_File.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_Revert, Me.MenuItem_Empty_04, Me.MenuItem_Import_Database, Me.MenuItem_Save, Me.MenuItem_Empty_02, Me.MenuItem_Exit})
        Me.MenuItem_File.Text = "&File"
        '
        'MenuItem_Revert
        '
        Me.MenuItem_Revert.Index = 0
        Me.MenuItem_Revert.Shortcut = System.Windows.Forms.Shortcut.CtrlR
        Me.MenuItem_Revert.Text = "&Revert"
        '
        'MenuItem_Empty_04
        '
        Me.MenuItem_Empty_04.Index = 1
        Me.MenuItem_Empty_04.Text = "-"
        '
        'MenuItem_Import_Database
        '
        Me.MenuItem_Import_Database.Index = 2
        Me.MenuItem_Import_Database.Shortcut = System.Windows.Forms.Shortcut.CtrlI
        Me.MenuItem_Import_Database.Text = "&Import database..."
        '
        'MenuItem_Save
        '
        Me.MenuItem_Save.Index = 3
        Me.MenuItem_Save.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.MenuItem_Save.Text = "&Save"
        '
        'MenuItem_Empty_02
        '
        Me.MenuItem_Empty_02.Index = 4
        Me.MenuItem_Empty_02.Text = "-"
        '
        'MenuItem_Exit
        '
        Me.MenuItem_Exit.Index = 5
        Me.MenuItem_Exit.Shortcut = System.Windows.Forms.Shortcut.CtrlF4
        Me.MenuItem_Exit.Text = "E&xit"
        '
        'MenuItem_Edit
        '
        Me.MenuItem_Edit.Index = 1
        Me.MenuItem_Edit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_Autofit_Columns, Me.MenuItem_Empty_05, Me.MenuItem_Clear_Errors, Me.MenuItem_Remove})
        Me.MenuItem_Edit.Text = "&Edit"
        '
        'MenuItem_Autofit_Columns
        '
        Me.MenuItem_Autofit_Columns.Index = 0
        Me.MenuItem_Autofit_Columns.Shortcut = System.Windows.Forms.Shortcut.CtrlF
        Me.MenuItem_Autofit_Columns.Text = "&Autofit columns"
        '
        'MenuItem_Empty_05
        '
        Me.MenuItem_Empty_05.Index = 1
        Me.MenuItem_Empty_05.Text = "-"
        '
        'MenuItem_Clear_Errors
        '
        Me.MenuItem_Clear_Errors.Index = 2
        Me.MenuItem_Clear_Errors.Shortcut = System.Windows.Forms.Shortcut.CtrlE
        Me.MenuItem_Clear_Errors.Text = "&Clear site errors"
        '
        'MenuItem_Remove
        '
        Me.MenuItem_Remove.Index = 3
        Me.MenuItem_Remove.Shortcut = System.Windows.Forms.Shortcut.CtrlDel
        Me.MenuItem_Remove.Text = "&Remove selected item"
        '
        'MenuItem_Tools
        '
        Me.MenuItem_Tools.Index = 2
        Me.MenuItem_Tools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_Run_Search, Me.MenuItem_Launch, Me.MenuItem_Download_Search_Results, Me.MenuItem_Empty_01, Me.MenuItem_Optimize_Database, Me.MenuItem_Empty_03, Me.MenuItem_Options})
        Me.MenuItem_Tools.Text = "&Tools"
        '
        'MenuItem_Run_Search
        '
        Me.MenuItem_Run_Search.Index = 0
        Me.MenuItem_Run_Search.Shortcut = System.Windows.Forms.Shortcut.F2
        Me.MenuItem_Run_Search.Text = "&Run search on selected item"
        '
        'MenuItem_Launch
        '
        Me.MenuItem_Launch.Index = 1
        Me.MenuItem_Launch.Shortcut = System.Windows.Forms.Shortcut.F3
        Me.MenuItem_Launch.Text = "&Launch selected item..."
        '
        'MenuItem_Download_Search_Results
        '
        Me.MenuItem_Download_Search_Results.Index = 2
        Me.MenuItem_Download_Search_Results.Shortcut = System.Windows.Forms.Shortcut.F4
        Me.MenuItem_Download_Search_Results.Text = "&Download search results"
        '
        'MenuItem_Empty_01
        '
        Me.MenuItem_Empty_01.Index = 3
        Me.MenuItem_Empty_01.Text = "-"
        '
        'MenuItem_Optimize_Database
        '
        Me.MenuItem_Optimize_Database.Index = 4
        Me.MenuItem_Optimize_Database.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.MenuItem_Optimize_Database.Text = "O&ptimize database indexes"
        '
        'MenuItem_Empty_03
        '
        Me.MenuItem_Empty_03.Index = 5
        Me.MenuItem_Empty_03.Text = "-"
        '
        'MenuItem_Options
        '
        Me.MenuItem_Options.Index = 6
        Me.MenuItem_Options.Text = "&Options..."
        '
        'MenuItem_Help_Help
        '
        Me.MenuItem_Help_Help.Index = 3
        Me.MenuItem_Help_Help.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_About, Me.MenuItem_Empty_06, Me.MenuItem_Help, Me.MenuItem_Empty_07, Me.MenuItem_License})
        Me.MenuItem_Help_Help.Text = "&Help"
        '
        'MenuItem_About
        '
        Me.MenuItem_About.Index = 0
        Me.MenuItem_About.Text = "&About"
        '
        'MenuItem_Empty_06
        '
        Me.MenuItem_Empty_06.Index = 1
        Me.MenuItem_Empty_06.Text = "-"
        '
        'MenuItem_Help
        '
        Me.MenuItem_Help.Index = 2
        Me.MenuItem_Help.Text = "&Help"
        '
        'MenuItem_Empty_07
        '
        Me.MenuItem_Empty_07.Index = 3
        Me.MenuItem_Empty_07.Text = "-"
        '
        'MenuItem_License
        '
        Me.MenuItem_License.Index = 4
        Me.MenuItem_License.Text = "&License"
        '
        'TabPage_Sites
        '
        Me.TabPage_Sites.Controls.Add(Me.Panel_Sites)
        Me.TabPage_Sites.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Sites.Name = "TabPage_Sites"
        Me.TabPage_Sites.Size = New System.Drawing.Size(624, 406)
        Me.TabPage_Sites.TabIndex = 0
        Me.TabPage_Sites.Text = "Sites"
        '
        'Panel_Sites
        '
        Me.Panel_Sites.Controls.Add(Me.Panel_SiteDatagrid)
        Me.Panel_Sites.Controls.Add(Me.Splitter_Sites)
        Me.Panel_Sites.Controls.Add(Me.Panel_SiteEdit)
        Me.Panel_Sites.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Sites.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Sites.Name = "Panel_Sites"
        Me.Panel_Sites.Size = New System.Drawing.Size(624, 406)
        Me.Panel_Sites.TabIndex = 0
        '
        'Panel_SiteDatagrid
        '
        Me.Panel_SiteDatagrid.Controls.Add(Me.DataGrid_Sites)
        Me.Panel_SiteDatagrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_SiteDatagrid.Location = New System.Drawing.Point(0, 147)
        Me.Panel_SiteDatagrid.Name = "Panel_SiteDatagrid"
        Me.Panel_SiteDatagrid.Size = New System.Drawing.Size(624, 259)
        Me.Panel_SiteDatagrid.TabIndex = 3
        '
        'DataGrid_Sites
        '
        Me.DataGrid_Sites.AllowNavigation = False
        Me.DataGrid_Sites.CaptionVisible = False
        Me.DataGrid_Sites.DataMember = ""
        Me.DataGrid_Sites.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid_Sites.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.HelpProvider.SetHelpKeyword(Me.DataGrid_Sites, "Sites tab")
        Me.HelpProvider.SetHelpNavigator(Me.DataGrid_Sites, System.Windows.Forms.HelpNavigator.KeywordIndex)
        Me.DataGrid_Sites.Location = New System.Drawing.Point(0, 0)
        Me.DataGrid_Sites.Name = "DataGrid_Sites"
        Me.DataGrid_Sites.PreferredColumnWidth = 80
        Me.DataGrid_Sites.ReadOnly = True
        Me.HelpProvider.SetShowHelp(Me.DataGrid_Sites, True)
        Me.DataGrid_Sites.Size = New System.Drawing.Size(624, 259)
        Me.DataGrid_Sites.TabIndex = 0
        Me.DataGrid_Sites.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DataGridTableStyle1})
        '
        'DataGridTableStyle1
        '
        Me.DataGridTableStyle1.DataGrid = Me.DataGrid_Sites
        Me.DataGridTableStyle1.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.DataGridTextBoxColumn1})
        Me.DataGridTableStyle1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGridTableStyle1.MappingName = ""
        '
        'DataGridTextBoxColumn1
        '
        Me.DataGridTextBoxColumn1.Format = ""
        Me.DataGridTextBoxColumn1.FormatInfo = Nothing
        Me.DataGridTextBoxColumn1.HeaderText = "testiii"
        Me.DataGridTextBoxColumn1.MappingName = ""
        Me.DataGridTextBoxColumn1.Width = 75
        '
        'Splitter_Sites
        '
        Me.Splitter_Sites.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter_Sites.Location = New System.Drawing.Point(0, 144)
        Me.Splitter_Sites.MinExtra = 0
        Me.Splitter_Sites.MinSize = 0
        Me.Splitter_Sites.Name = "Splitter_Sites"
        Me.Splitter_Sites.Size = New System.Drawing.Size(624, 3)
        Me.Splitter_Sites.TabIndex = 2
        Me.Splitter_Sites.TabStop = False
        '
        'Panel_SiteEdit
        '
        Me.Panel_SiteEdit.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Panel_SiteEdit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_SiteEdit.Controls.Add(Me.Button_Add)
        Me.Panel_SiteEdit.Controls.Add(Me.Label_Txt_LevelsToSeek)
        Me.Panel_SiteEdit.Controls.Add(Me.NumericUpDown_LevelsToSeek)
        Me.Panel_SiteEdit.Controls.Add(Me.Label_Txt_LinkStyleToFind)
        Me.Panel_SiteEdit.Controls.Add(Me.Label_Txt_LinkStyleToFollow)
        Me.Panel_SiteEdit.Controls.Add(Me.Label_Txt_Address)
        Me.Panel_SiteEdit.Controls.Add(Me.TextBox_LinkPatternToFind)
        Me.Panel_SiteEdit.Controls.Add(Me.TextBox_LinkPatternToFollow)
        Me.Panel_SiteEdit.Controls.Add(Me.TextBox_Address)
        Me.Panel_SiteEdit.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_SiteEdit.Location = New System.Drawing.Point(0, 0)
        Me.Panel_SiteEdit.Name = "Panel_SiteEdit"
        Me.Panel_SiteEdit.Size = New System.Drawing.Size(624, 144)
        Me.Panel_SiteEdit.TabIndex = 1
        '
        'Button_Add
        '
        Me.Button_Add.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Add.BackColor = System.Drawing.SystemColors.Control
        Me.Button_Add.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HelpProvider.SetHelpKeyword(Me.Button_Add, "Sites tab")
        Me.HelpProvider.SetHelpNavigator(Me.Button_Add, System.Windows.Forms.HelpNavigator.KeywordIndex)
        Me.HelpProvider.SetHelpString(Me.Button_Add, "")
        Me.Button_Add.Location = New System.Drawing.Point(528, 16)
        Me.Button_Add.Name = "Button_Add"
        Me.HelpProvider.SetShowHelp(Me.Button_Add, True)
        Me.Button_Add.Size = New System.Drawing.Size(80, 24)
        Me.Button_Add.TabIndex = 8
        Me.Button_Add.Text = "&Add new"
        '
        'Label_Txt_LevelsToSeek
        '
        Me.Label_Txt_LevelsToSeek.Location = New System.Drawing.Point(8, 112)
        Me.Label_Txt_LevelsToSeek.Name = "Label_Txt_LevelsToSeek"
        Me.Label_Txt_LevelsToSeek.Size = New System.Drawing.Size(104, 16)
        Me.Label_Txt_LevelsToSeek.TabIndex = 7
        Me.Label_Txt_LevelsToSeek.Text = "Levels to seek"
        '
        'NumericUpDown_LevelsToSeek
        '
        Me.NumericUpDown_LevelsToSeek.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HelpProvider.SetHelpKeyword(Me.NumericUpDown_LevelsToSeek, "Sites tab")
        Me.HelpProvider.SetHelpNavigator(Me.NumericUpDown_LevelsToSeek, System.Windows.Forms.HelpNavigator.KeywordIndex)
        Me.HelpProvider.SetHelpString(Me.NumericUpDown_LevelsToSeek, "")
        Me.NumericUpDown_LevelsToSeek.Location = New System.Drawing.Point(128, 112)
        Me.NumericUpDown_LevelsToSeek.Maximum = New Decimal(New Integer() {500000, 0, 0, 0})
        Me.NumericUpDown_LevelsToSeek.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_LevelsToSeek.Name = "NumericUpDown_LevelsToSeek"
        Me.HelpProvider.SetShowHelp(Me.NumericUpDown_LevelsToSeek, True)
        Me.NumericUpDown_LevelsToSeek.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDown_LevelsToSeek.TabIndex = 6
        Me.NumericUpDown_LevelsToSeek.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label_Txt_LinkStyleToFind
        '
        Me.Label_Txt_LinkStyleToFind.Location = New System.Drawing.Point(8, 80)
        Me.Label_Txt_LinkStyleToFind.Name = "Label_Txt_LinkStyleToFind"
        Me.Label_Txt_LinkStyleToFind.Size = New System.Drawing.Size(104, 16)
        Me.Label_Txt_LinkStyleToFind.TabIndex = 5
        Me.Label_Txt_LinkStyleToFind.Text = "Link style to find"
        '
        'Label_Txt_LinkStyleToFollow
        '
        Me.Label_Txt_LinkStyleToFollow.Location = New System.Drawing.Point(8, 48)
        Me.Label_Txt_LinkStyleToFollow.Name = "Label_Txt_LinkStyleToFollow"
        Me.Label_Txt_LinkStyleToFollow.Size = New System.Drawing.Size(104, 16)
        Me.Label_Txt_LinkStyleToFollow.TabIndex = 4
        Me.Label_Txt_LinkStyleToFollow.Text = "Link style to follow"
        '
        'Label_Txt_Address
        '
        Me.Label_Txt_Address.Location = New System.Drawing.Point(8, 16)
        Me.Label_Txt_Address.Name = "Label_Txt_Address"
        Me.Label_Txt_Address.Size = New System.Drawing.Size(104, 16)
        Me.Label_Txt_Address.TabIndex = 3
        Me.Label_Txt_Address.Text = "Address"
        '
        'TextBox_LinkPatternToFind
        '
        Me.TextBox_LinkPatternToFind.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_LinkPatternToFind.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HelpProvider.SetHelpKeyword(Me.TextBox_LinkPatternToFind, "Sites tab")
        Me.HelpProvider.SetHelpNavigator(Me.TextBox_LinkPatternToFind, System.Windows.Forms.HelpNavigator.KeywordIndex)
        Me.HelpProvider.SetHelpString(Me.TextBox_LinkPatternToFind, "")
        Me.TextBox_LinkPatternToFind.Location = New System.Drawing.Point(128, 80)
        Me.TextBox_LinkPatternToFind.Name = "TextBox_LinkPatternToFind"
        Me.HelpProvider.SetShowHelp(Me.TextBox_LinkPatternToFind, True)
        Me.TextBox_LinkPatternToFind.Size = New System.Drawing.Size(384, 20)
        Me.TextBox_LinkPatternToFind.TabIndex = 2
        Me.TextBox_LinkPatternToFind.Text = ""
        '
        'TextBox_LinkPatternToFollow
        '
        Me.TextBox_LinkPatternToFollow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_LinkPatternToFollow.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HelpProvider.SetHelpKeyword(Me.TextBox_LinkPatternToFollow, "Sites tab")
        Me.HelpProvider.SetHelpNavigator(Me.TextBox_LinkPatternToFollow, System.Windows.Forms.HelpNavigator.KeywordIndex)
        Me.HelpProvider.SetHelpString(Me.TextBox_LinkPatternToFollow, "")
        Me.TextBox_LinkPatternToFollow.Location = New System.Drawing.Point(128, 48)
        Me.TextBox_LinkPatternToFollow.Name = "TextBox_LinkPatternToFollow"
        Me.HelpProvider.SetShowHelp(Me.TextBox_LinkPatternToFollow, True)
        Me.TextBox_LinkPatternToFollow.Size = New System.Drawing.Size(384, 20)
        Me.TextBox_LinkPatternToFollow.TabIndex = 1
        Me.TextBox_LinkPatternToFollow.Text = ""
        '
        'TextBox_Address
        '
        Me.TextBox_Address.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_Address.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HelpProvider.SetHelpKeyword(Me.TextBox_Address, "Sites tab")
        Me.HelpProvider.SetHelpNavigator(Me.TextBox_Address, System.Windows.Forms.HelpNavigator.KeywordIndex)
        Me.HelpProvider.SetHelpString(Me.TextBox_Address, "")
        Me.TextBox_Address.Location = New System.Drawing.Point(128, 16)
        Me.TextBox_Address.Name = "TextBox_Address"
        Me.HelpProvider.SetShowHelp(Me.TextBox_Address, True)
        Me.TextBox_Address.Size = New System.Drawing.Size(384, 20)
        Me.TextBox_Address.TabIndex = 0
        Me.TextBox_Address.Text = ""
        '
        'TabPage_Links
        '
        Me.TabPage_Links.Controls.Add(Me.Panel_Links)
        Me.TabPage_Links.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Links.Name = "TabPage_Links"
        Me.TabPage_Links.Size = New System.Drawing.Size(624, 406)
        Me.TabPage_Links.TabIndex = 1
        Me.TabPage_Links.Text = "Links"
        '
        'Panel_Links
        '
        Me.Panel_Links.Controls.Add(Me.DataGrid_Links)
        Me.Panel_Links.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Links.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Links.Name = "Panel_Links"
        Me.Panel_Links.Size = New System.Drawing.Size(624, 406)
        Me.Panel_Links.TabIndex = 8
        '
        'DataGrid_Links
        '
        Me.DataGrid_Links.AllowNavigation = False
        Me.DataGrid_Links.CaptionVisible = False
        Me.DataGrid_Links.DataMember = ""
        Me.DataGrid_Links.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid_Links.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.HelpProvider.SetHelpKeyword(Me.DataGrid_Links, "Links tab")
        Me.HelpProvider.SetHelpNavigator(Me.DataGrid_Links, System.Windows.Forms.HelpNavigator.KeywordIndex)
        Me.DataGrid_Links.Location = New System.Drawing.Point(0, 0)
        Me.DataGrid_Links.Name = "DataGrid_Links"
        Me.DataGrid_Links.PreferredColumnWidth = 140
        Me.DataGrid_Links.ReadOnly = True
        Me.HelpProvider.SetShowHelp(Me.DataGrid_Links, True)
        Me.DataGrid_Links.Size = New System.Drawing.Size(624, 406)
        Me.DataGrid_Links.TabIndex = 0
        '
        'TabPage_Errors
        '
        Me.TabPage_Errors.Controls.Add(Me.Panel_Errors)
        Me.TabPage_Errors.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Errors.Name = "TabPage_Errors"
        Me.TabPage_Errors.Size = New System.Drawing.Size(624, 406)
        Me.TabPage_Errors.TabIndex = 2
        Me.TabPage_Errors.Text = "Site errors"
        '
        'Panel_Errors
        '
        Me.Panel_Errors.Controls.Add(Me.DataGrid_Errors)
        Me.Panel_Errors.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Errors.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Errors.Name = "Panel_Errors"
        Me.Panel_Errors.Size = New System.Drawing.Size(624, 406)
        Me.Panel_Errors.TabIndex = 0
        '
        'DataGrid_Errors
        '
        Me.DataGrid_Errors.AllowNavigation = False
        Me.DataGrid_Errors.CaptionVisible = False
        Me.DataGrid_Errors.DataMember = ""
        Me.DataGrid_Errors.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid_Errors.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.HelpProvider.SetHelpKeyword(Me.DataGrid_Errors, "Site errors tab")
        Me.HelpProvider.SetHelpNavigator(Me.DataGrid_Errors, System.Windows.Forms.HelpNavigator.KeywordIndex)
        Me.DataGrid_Errors.Location = New System.Drawing.Point(0, 0)
        Me.DataGrid_Errors.Name = "DataGrid_Errors"
        Me.DataGrid_Errors.PreferredColumnWidth = 140
        Me.DataGrid_Errors.ReadOnly = True
        Me.HelpProvider.SetShowHelp(Me.DataGrid_Errors, True)
        Me.DataGrid_Errors.Size = New System.Drawing.Size(624, 406)
        Me.DataGrid_Errors.TabIndex = 0
        '
        'TabControl_Data
        '
        Me.TabControl_Data.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl_Data.Controls.Add(Me.TabPage_Sites)
        Me.TabControl_Data.Controls.Add(Me.TabPage_Errors)
        Me.TabControl_Data.Controls.Add(Me.TabPage_FileErrors)
        Me.TabControl_Data.Controls.Add(Me.TabPage_Links)
        Me.TabControl_Data.Controls.Add(Me.TabPage_Search)
        Me.TabControl_Data.Controls.Add(Me.TabPage_Downloads)
        Me.HelpProvider.SetHelpKeyword(Me.TabControl_Data, "Tab Tree")
        Me.HelpProvider.SetHelpNavigator(Me.TabControl_Data, System.Windows.Forms.HelpNavigator.KeywordIndex)
        Me.TabControl_Data.ItemSize = New System.Drawing.Size(42, 18)
        Me.TabControl_Data.Location = New System.Drawing.Point(0, 0)
        Me.TabControl_Data.Name = "TabControl_Data"
        Me.TabControl_Data.SelectedIndex = 0
        Me.HelpProvider.SetShowHelp(Me.TabControl_Data, True)
        Me.TabControl_Data.Size = New System.Drawing.Size(632, 432)
        Me.TabControl_Data.TabIndex = 10
        '
        'TabPage_FileErrors
        '
        Me.TabPage_FileErrors.Controls.Add(Me.Panel_FileErrors)
        Me.TabPage_FileErrors.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_FileErrors.Name = "TabPage_FileErrors"
        Me.TabPage_FileErrors.Size = New System.Drawing.Size(624, 406)
        Me.TabPage_FileErrors.TabIndex = 5
        Me.TabPage_FileErrors.Text = "File errors"
        '
        'Panel_FileErrors
        '
        Me.Panel_FileErrors.Controls.Add(Me.ListView_FileErrors)
        Me.Panel_FileErrors.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_FileErrors.Location = New System.Drawing.Point(0, 0)
        Me.Panel_FileErrors.Name = "Panel_FileErrors"
        Me.Panel_FileErrors.Size = New System.Drawing.Size(624, 406)
        Me.Panel_FileErrors.TabIndex = 0
        '
        'ListView_FileErrors
        '
        Me.ListView_FileErrors.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Col_ErrorFile, Me.Col_Error})
        Me.ListView_FileErrors.ContextMenu = Me.ContextMenu_ListviewFileErrors
        Me.ListView_FileErrors.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView_FileErrors.FullRowSelect = True
        Me.HelpProvider.SetHelpKeyword(Me.ListView_FileErrors, "File errors tab")
        Me.HelpProvider.SetHelpNavigator(Me.ListView_FileErrors, System.Windows.Forms.HelpNavigator.KeywordIndex)
        Me.ListView_FileErrors.Location = New System.Drawing.Point(0, 0)
        Me.ListView_FileErrors.MultiSelect = False
        Me.ListView_FileErrors.Name = "ListView_FileErrors"
        Me.HelpProvider.SetShowHelp(Me.ListView_FileErrors, True)
        Me.ListView_FileErrors.Size = New System.Drawing.Size(624, 406)
        Me.ListView_FileErrors.TabIndex = 0
        Me.ListView_FileErrors.View = System.Windows.Forms.View.Details
        '
        'Col_ErrorFile
        '
        Me.Col_ErrorFile.Text = "File"
        Me.Col_ErrorFile.Width = 420
        '
        'Col_Error
        '
        Me.Col_Error.Text = "Error"
        Me.Col_Error.Width = 200
        '
        'ContextMenu_ListviewFileErrors
        '
        Me.ContextMenu_ListviewFileErrors.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_Clear_File_Errors, Me.MenuItem_Copy})
        '
        'MenuItem_Clear_File_Errors
        '
        Me.MenuItem_Clear_File_Errors.Index = 0
        Me.MenuItem_Clear_File_Errors.Text = "Clear errors"
        '
        'MenuItem_Copy
        '
        Me.MenuItem_Copy.Index = 1
        Me.MenuItem_Copy.Text = "Copy"
        '
        'TabPage_Search
        '
        Me.TabPage_Search.Controls.Add(Me.Panel_DatagridSearch)
        Me.TabPage_Search.Controls.Add(Me.Splitter_Search)
        Me.TabPage_Search.Controls.Add(Me.Panel_Search)
        Me.TabPage_Search.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Search.Name = "TabPage_Search"
        Me.TabPage_Search.Size = New System.Drawing.Size(624, 406)
        Me.TabPage_Search.TabIndex = 3
        Me.TabPage_Search.Text = "Search links"
        '
        'Panel_DatagridSearch
        '
        Me.Panel_DatagridSearch.Controls.Add(Me.DataGrid_Search)
        Me.Panel_DatagridSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_DatagridSearch.Location = New System.Drawing.Point(0, 117)
        Me.Panel_DatagridSearch.Name = "Panel_DatagridSearch"
        Me.Panel_DatagridSearch.Size = New System.Drawing.Size(624, 289)
        Me.Panel_DatagridSearch.TabIndex = 5
        '
        'DataGrid_Search
        '
        Me.DataGrid_Search.AllowNavigation = False
        Me.DataGrid_Search.CaptionBackColor = System.Drawing.Color.Silver
        Me.DataGrid_Search.CaptionVisible = False
        Me.DataGrid_Search.DataMember = ""
        Me.DataGrid_Search.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid_Search.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.HelpProvider.SetHelpKeyword(Me.DataGrid_Search, "Search links tab")
        Me.HelpProvider.SetHelpNavigator(Me.DataGrid_Search, System.Windows.Forms.HelpNavigator.KeywordIndex)
        Me.DataGrid_Search.Location = New System.Drawing.Point(0, 0)
        Me.DataGrid_Search.Name = "DataGrid_Search"
        Me.DataGrid_Search.PreferredColumnWidth = 140
        Me.DataGrid_Search.ReadOnly = True
        Me.HelpProvider.SetShowHelp(Me.DataGrid_Search, True)
        Me.DataGrid_Search.Size = New System.Drawing.Size(624, 289)
        Me.DataGrid_Search.TabIndex = 3
        '
        'Splitter_Search
        '
        Me.Splitter_Search.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter_Search.Location = New System.Drawing.Point(0, 114)
        Me.Splitter_Search.MinExtra = 0
        Me.Splitter_Search.MinSize = 0
        Me.Splitter_Search.Name = "Splitter_Search"
        Me.Splitter_Search.Size = New System.Drawing.Size(624, 3)
        Me.Splitter_Search.TabIndex = 4
        Me.Splitter_Search.TabStop = False
        '
        'Panel_Search
        '
        Me.Panel_Search.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Panel_Search.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_Search.Controls.Add(Me.Button_Remove_All)
        Me.Panel_Search.Controls.Add(Me.Label_Search_Method)
        Me.Panel_Search.Controls.Add(Me.RadioButton_Search_Within_Results)
        Me.Panel_Search.Controls.Add(Me.RadioButton_New_Result_Group)
        Me.Panel_Search.Controls.Add(Me.Button_Search)
        Me.Panel_Search.Controls.Add(Me.Label_Txt_Search_For)
        Me.Panel_Search.Controls.Add(Me.TextBox_Expression)
        Me.Panel_Search.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Search.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Search.Name = "Panel_Search"
        Me.Panel_Search.Size = New System.Drawing.Size(624, 114)
        Me.Panel_Search.TabIndex = 2
        '
        'Label_Search_Method
        '
        Me.Label_Search_Method.Location = New System.Drawing.Point(8, 48)
        Me.Label_Search_Method.Name = "Label_Search_Method"
        Me.Label_Search_Method.Size = New System.Drawing.Size(104, 16)
        Me.Label_Search_Method.TabIndex = 12
        Me.Label_Search_Method.Text = "Search method"
        '
        'RadioButton_Search_Within_Results
        '
        Me.HelpProvider.SetHelpKeyword(Me.RadioButton_Search_Within_Results, "Search links tab")
        Me.HelpProvider.SetHelpNavigator(Me.RadioButton_Search_Within_Results, System.Windows.Forms.HelpNavigator.KeywordIndex)
        Me.RadioButton_Search_Within_Results.Location = New System.Drawing.Point(128, 72)
        Me.RadioButton_Search_Within_Results.Name = "RadioButton_Search_Within_Results"
        Me.HelpProvider.SetShowHelp(Me.RadioButton_Search_Within_Results, True)
        Me.RadioButton_Search_Within_Results.Size = New System.Drawing.Size(384, 16)
        Me.RadioButton_Search_Within_Results.TabIndex = 11
        Me.RadioButton_Search_Within_Results.Text = "S&earch within the result group"
        '
        'RadioButton_New_Result_Group
        '
        Me.RadioButton_New_Result_Group.Checked = True
        Me.HelpProvider.SetHelpKeyword(Me.RadioButton_New_Result_Group, "Search links tab")
        Me.HelpProvider.SetHelpNavigator(Me.RadioButton_New_Result_Group, System.Windows.Forms.HelpNavigator.KeywordIndex)
        Me.RadioButton_New_Result_Group.Location = New System.Drawing.Point(128, 48)
        Me.RadioButton_New_Result_Group.Name = "RadioButton_New_Result_Group"
        Me.HelpProvider.SetShowHelp(Me.RadioButton_New_Result_Group, True)
        Me.RadioButton_New_Result_Group.Size = New System.Drawing.Size(384, 16)
        Me.RadioButton_New_Result_Group.TabIndex = 10
        Me.RadioButton_New_Result_Group.TabStop = True
        Me.RadioButton_New_Result_Group.Text = "&Get new result group"
        '
        'Button_Remove_All
        '
        Me.Button_Remove_All.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Remove_All.BackColor = System.Drawing.SystemColors.Control
        Me.Button_Remove_All.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HelpProvider.SetHelpKeyword(Me.Button_Remove_All, "Search links tab")
        Me.HelpProvider.SetHelpNavigator(Me.Button_Remove_All, System.Windows.Forms.HelpNavigator.KeywordIndex)
        Me.Button_Remove_All.Location = New System.Drawing.Point(528, 64)
        Me.Button_Remove_All.Name = "Button_Remove_All"
        Me.HelpProvider.SetShowHelp(Me.Button_Remove_All, True)
        Me.Button_Remove_All.Size = New System.Drawing.Size(80, 24)
        Me.Button_Remove_All.TabIndex = 3
        Me.Button_Remove_All.Text = "&Remove all"
        '
        'Button_Search
        '
        Me.Button_Search.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Search.BackColor = System.Drawing.SystemColors.Control
        Me.Button_Search.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HelpProvider.SetHelpKeyword(Me.Button_Search, "Search links tab")
        Me.HelpProvider.SetHelpNavigator(Me.Button_Search, System.Windows.Forms.HelpNavigator.KeywordIndex)
        Me.Button_Search.Location = New System.Drawing.Point(528, 16)
        Me.Button_Search.Name = "Button_Search"
        Me.HelpProvider.SetShowHelp(Me.Button_Search, True)
        Me.Button_Search.Size = New System.Drawing.Size(80, 24)
        Me.Button_Search.TabIndex = 1
        Me.Button_Search.Text = "&Search"
        '
        'Label_Txt_Search_For
        '
        Me.Label_Txt_Search_For.Location = New System.Drawing.Point(8, 16)
        Me.Label_Txt_Search_For.Name = "Label_Txt_Search_For"
        Me.Label_Txt_Search_For.Size = New System.Drawing.Size(104, 16)
        Me.Label_Txt_Search_For.TabIndex = 3
        Me.Label_Txt_Search_For.Text = "Search for"
        '
        'TextBox_Expression
        '
        Me.TextBox_Expression.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_Expression.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HelpProvider.SetHelpKeyword(Me.TextBox_Expression, "Search links tab")
        Me.HelpProvider.SetHelpNavigator(Me.TextBox_Expression, System.Windows.Forms.HelpNavigator.KeywordIndex)
        Me.TextBox_Expression.Location = New System.Drawing.Point(128, 16)
        Me.TextBox_Expression.Name = "TextBox_Expression"
        Me.HelpProvider.SetShowHelp(Me.TextBox_Expression, True)
        Me.TextBox_Expression.Size = New System.Drawing.Size(384, 20)
        Me.TextBox_Expression.TabIndex = 0
        Me.TextBox_Expression.Text = ""
        '
        'TabPage_Downloads
        '
        Me.TabPage_Downloads.Controls.Add(Me.Panel_Download)
        Me.TabPage_Downloads.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Downloads.Name = "TabPage_Downloads"
        Me.TabPage_Downloads.Size = New System.Drawing.Size(624, 406)
        Me.TabPage_Downloads.TabIndex = 4
        Me.TabPage_Downloads.Text = "Downloads"
        '
        'Panel_Download
        '
        Me.Panel_Download.Controls.Add(Me.ListView_FileDownloads)
        Me.Panel_Download.Controls.Add(Me.Splitter_Downloads)
        Me.Panel_Download.Controls.Add(Me.Panel_PageDownloads)
        Me.Panel_Download.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Download.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Download.Name = "Panel_Download"
        Me.Panel_Download.Size = New System.Drawing.Size(624, 406)
        Me.Panel_Download.TabIndex = 15
        '
        'ListView_FileDownloads
        '
        Me.ListView_FileDownloads.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Col_File, Me.Col_CurrentFile, Me.Col_TotalFiles, Me.Col_FileErrors, Me.Col_FileStatus})
        Me.ListView_FileDownloads.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView_FileDownloads.FullRowSelect = True
        Me.HelpProvider.SetHelpKeyword(Me.ListView_FileDownloads, "Downloads tab")
        Me.HelpProvider.SetHelpNavigator(Me.ListView_FileDownloads, System.Windows.Forms.HelpNavigator.KeywordIndex)
        Me.ListView_FileDownloads.Location = New System.Drawing.Point(0, 205)
        Me.ListView_FileDownloads.MultiSelect = False
        Me.ListView_FileDownloads.Name = "ListView_FileDownloads"
        Me.HelpProvider.SetShowHelp(Me.ListView_FileDownloads, True)
        Me.ListView_FileDownloads.Size = New System.Drawing.Size(624, 201)
        Me.ListView_FileDownloads.TabIndex = 16
        Me.ListView_FileDownloads.View = System.Windows.Forms.View.Details
        '
        'Col_File
        '
        Me.Col_File.Text = "File"
        Me.Col_File.Width = 407
        '
        'Col_CurrentFile
        '
        Me.Col_CurrentFile.Text = "Current file"
        Me.Col_CurrentFile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Col_CurrentFile.Width = 63
        '
        'Col_TotalFiles
        '
        Me.Col_TotalFiles.Text = "Total files"
        Me.Col_TotalFiles.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Col_FileErrors
        '
        Me.Col_FileErrors.Text = "Errors"
        Me.Col_FileErrors.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Col_FileErrors.Width = 40
        '
        'Col_FileStatus
        '
        Me.Col_FileStatus.Text = "Status"
        Me.Col_FileStatus.Width = 50
        '
        'ContextMenu_ListviewFileDownloads
        '
        Me.ContextMenu_ListviewFileDownloads.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_AbortAllFileDownloads, Me.MenuItem_AbortFileDownload, Me.MenuItemEmpty01, Me.MenuItemPauseResumeFileDownload})
        '
        'MenuItem_AbortAllFileDownloads
        '
        Me.MenuItem_AbortAllFileDownloads.Index = 0
        Me.MenuItem_AbortAllFileDownloads.Text = "Abort all file downloads..."
        '
        'MenuItem_AbortFileDownload
        '
        Me.MenuItem_AbortFileDownload.Index = 1
        Me.MenuItem_AbortFileDownload.Text = "Abort selected file download..."
        '
        'MenuItemEmpty01
        '
        Me.MenuItemEmpty01.Index = 2
        Me.MenuItemEmpty01.Text = "-"
        '
        'MenuItemPauseResumeFileDownload
        '
        Me.MenuItemPauseResumeFileDownload.Index = 3
        Me.MenuItemPauseResumeFileDownload.Text = PAUSE_DOWNLOAD
        '
        'Splitter_Downloads
        '
        Me.Splitter_Downloads.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Splitter_Downloads.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter_Downloads.Location = New System.Drawing.Point(0, 202)
        Me.Splitter_Downloads.Name = "Splitter_Downloads"
        Me.Splitter_Downloads.Size = New System.Drawing.Size(624, 3)
        Me.Splitter_Downloads.TabIndex = 15
        Me.Splitter_Downloads.TabStop = False
        '
        'Panel_PageDownloads
        '
        Me.Panel_PageDownloads.BackColor = System.Drawing.SystemColors.Control
        Me.Panel_PageDownloads.Controls.Add(Me.ListView_PageDownloads)
        Me.Panel_PageDownloads.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_PageDownloads.Location = New System.Drawing.Point(0, 0)
        Me.Panel_PageDownloads.Name = "Panel_PageDownloads"
        Me.Panel_PageDownloads.Size = New System.Drawing.Size(624, 202)
        Me.Panel_PageDownloads.TabIndex = 14
        '
        'ListView_PageDownloads
        '
        Me.ListView_PageDownloads.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_PageDownloads.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Col_Site, Me.Col_Levels, Me.Col_TotalLevels, Me.Col_CurrentItem, Me.Col_TotalItems, Me.Col_Found, Me.Col_Errors, Me.Col_HitCount, Me.Col_Status})
        Me.ListView_PageDownloads.Cursor = System.Windows.Forms.Cursors.Default
        Me.ListView_PageDownloads.FullRowSelect = True
        Me.HelpProvider.SetHelpKeyword(Me.ListView_PageDownloads, "Downloads tab")
        Me.HelpProvider.SetHelpNavigator(Me.ListView_PageDownloads, System.Windows.Forms.HelpNavigator.KeywordIndex)
        Me.ListView_PageDownloads.Location = New System.Drawing.Point(0, 0)
        Me.ListView_PageDownloads.MultiSelect = False
        Me.ListView_PageDownloads.Name = "ListView_PageDownloads"
        Me.HelpProvider.SetShowHelp(Me.ListView_PageDownloads, True)
        Me.ListView_PageDownloads.Size = New System.Drawing.Size(624, 200)
        Me.ListView_PageDownloads.TabIndex = 0
        Me.ListView_PageDownloads.View = System.Windows.Forms.View.Details
        '
        'Col_Site
        '
        Me.Col_Site.Text = "Site"
        Me.Col_Site.Width = 189
        '
        'Col_Levels
        '
        Me.Col_Levels.Text = "Level"
        Me.Col_Levels.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Col_Levels.Width = 38
        '
        'Col_TotalLevels
        '
        Me.Col_TotalLevels.Text = "Total levels"
        Me.Col_TotalLevels.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Col_TotalLevels.Width = 66
        '
        'Col_CurrentItem
        '
        Me.Col_CurrentItem.Text = "Current item"
        Me.Col_CurrentItem.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Col_CurrentItem.Width = 68
        '
        'Col_TotalItems
        '
        Me.Col_TotalItems.Text = "Total items"
        Me.Col_TotalItems.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Col_TotalItems.Width = 63
        '
        'Col_Found
        '
        Me.Col_Found.Text = "Found"
        Me.Col_Found.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Col_Found.Width = 43
        '
        'Col_Errors
        '
        Me.Col_Errors.Text = "Errors"
        Me.Col_Errors.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Col_Errors.Width = 40
        '
        'Col_HitCount
        '
        Me.Col_HitCount.Text = "Duplicates"
        Me.Col_HitCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Col_HitCount.Width = 63
        '
        'Col_Status
        '
        Me.Col_Status.Text = "Status"
        Me.Col_Status.Width = 50
        '
        'ContextMenu_ListviewPageDownloads
        '
        Me.ContextMenu_ListviewPageDownloads.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_Abort_All, Me.MenuItem_Abort, Me.MenuItem_Abort_And_Update, Me.MenuItemEmpty, Me.MenuItemPauseResumePageDownload})
        '
        'MenuItem_Abort_All
        '
        Me.MenuItem_Abort_All.Index = 0
        Me.MenuItem_Abort_All.Text = "Abort all site downloads..."
        '
        'MenuItem_Abort
        '
        Me.MenuItem_Abort.Index = 1
        Me.MenuItem_Abort.Text = "Abort selected site download..."
        '
        'MenuItem_Abort_And_Update
        '
        Me.MenuItem_Abort_And_Update.Index = 2
        Me.MenuItem_Abort_And_Update.Text = "Abort selected site download and update database..."
        '
        'MenuItemEmpty
        '
        Me.MenuItemEmpty.Index = 3
        Me.MenuItemEmpty.Text = "-"
        '
        'MenuItemPauseResumePageDownload
        '
        Me.MenuItemPauseResumePageDownload.Index = 4
        Me.MenuItemPauseResumePageDownload.Text = PAUSE_DOWNLOAD
        '
        'StatusBar
        '
        Me.StatusBar.Location = New System.Drawing.Point(0, 430)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel_Message, Me.StatusBarPanel_Objects, Me.StatusBarPanel_Downloads})
        Me.StatusBar.ShowPanels = True
        Me.StatusBar.Size = New System.Drawing.Size(632, 16)
        Me.StatusBar.TabIndex = 11
        Me.StatusBar.Text = "StatusBar"
        '
        'StatusBarPanel_Message
        '
        Me.StatusBarPanel_Message.Text = READY
        '
        'StatusBarPanel_Objects
        '
        Me.StatusBarPanel_Objects.Text = "0 objects"
        '
        'StatusBarPanel_Downloads
        '
        Me.StatusBarPanel_Downloads.Text = "0 downloads"
        '
        'HelpProvider
        '
        Me.HelpProvider.HelpNamespace = ""
        '
        'Form_Data
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(632, 446)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.TabControl_Data)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu
        Me.MinimumSize = New System.Drawing.Size(640, 480)
        Me.Name = "Form_Data"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Where Spider"
        Me.TabPage_Sites.ResumeLayout(False)
        Me.Panel_Sites.ResumeLayout(False)
        Me.Panel_SiteDatagrid.ResumeLayout(False)
        CType(Me.DataGrid_Sites, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_SiteEdit.ResumeLayout(False)
        CType(Me.NumericUpDown_LevelsToSeek, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_Links.ResumeLayout(False)
        Me.Panel_Links.ResumeLayout(False)
        CType(Me.DataGrid_Links, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_Errors.ResumeLayout(False)
        Me.Panel_Errors.ResumeLayout(False)
        CType(Me.DataGrid_Errors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl_Data.ResumeLayout(False)
        Me.TabPage_FileErrors.ResumeLayout(False)
        Me.Panel_FileErrors.ResumeLayout(False)
        Me.TabPage_Search.ResumeLayout(False)
        Me.Panel_DatagridSearch.ResumeLayout(False)
        CType(Me.DataGrid_Search, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Search.ResumeLayout(False)
        Me.TabPage_Downloads.ResumeLayout(False)
        Me.Panel_Download.ResumeLayout(False)
        Me.Panel_PageDownloads.ResumeLayout(False)
        CType(Me.StatusBarPanel_Message, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel_Objects, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel_Downloads, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
