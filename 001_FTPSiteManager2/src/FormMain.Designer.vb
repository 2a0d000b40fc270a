Partial Class FormMain
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ImageListBrowse = New System.Windows.Forms.ImageList(Me.components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.listLocal = New System.Windows.Forms.ListView()
        Me.ColumnLocalFile = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnLocalSize = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnLocalType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnLocalDate = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.localViewStyle = New System.Windows.Forms.ComboBox()
        Me.butUpDirXP1 = New System.Windows.Forms.Button()
        Me.StatusBar1 = New Elegant.Ui.StatusBar()
        Me.StatusBarNotificationsArea1 = New Elegant.Ui.StatusBarNotificationsArea()
        Me.StatusBarPane2 = New Elegant.Ui.StatusBarPane()
        Me.LabelLocal = New Elegant.Ui.Label()
        Me.StatusBarControlsArea1 = New Elegant.Ui.StatusBarControlsArea()
        Me.StatusBarPane1 = New Elegant.Ui.StatusBarPane()
        Me.LabelNumberLocal = New Elegant.Ui.Label()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.panelBtnsActionsXP = New System.Windows.Forms.Panel()
        Me.imgToolbars = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.listServer = New System.Windows.Forms.ListView()
        Me.ColumnServerFile = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnServerSize = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnServerType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnServerDate = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.StatusBar2 = New Elegant.Ui.StatusBar()
        Me.StatusBarNotificationsArea2 = New Elegant.Ui.StatusBarNotificationsArea()
        Me.StatusBarPane4 = New Elegant.Ui.StatusBarPane()
        Me.LabelServer = New Elegant.Ui.Label()
        Me.StatusBarControlsArea2 = New Elegant.Ui.StatusBarControlsArea()
        Me.StatusBarPane3 = New Elegant.Ui.StatusBarPane()
        Me.LabelNumberServer = New Elegant.Ui.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.cboRemoteDir = New System.Windows.Forms.ComboBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.serverViewStyle = New System.Windows.Forms.ComboBox()
        Me.butUpDirRemoteXP1 = New System.Windows.Forms.Button()
        Me.RibbonTabConnection = New Elegant.Ui.RibbonTabPage()
        Me.RibbonGroup1 = New Elegant.Ui.RibbonGroup()
        Me.boutonConnect = New Elegant.Ui.Button()
        Me.Separator3 = New Elegant.Ui.Separator()
        Me.boutonDisconnect = New Elegant.Ui.Button()
        Me.Separator1 = New Elegant.Ui.Separator()
        Me.boutonRemove = New Elegant.Ui.Button()
        Me.Separator2 = New Elegant.Ui.Separator()
        Me.boutonProperties = New Elegant.Ui.Button()
        Me.RibbonGroup12 = New Elegant.Ui.RibbonGroup()
        Me.boutonAdd = New Elegant.Ui.Button()
        Me.formFrameSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.ApplicationMenu1 = New Elegant.Ui.ApplicationMenu(Me.components)
        Me.ToggleButton1 = New Elegant.Ui.ToggleButton()
        Me.RibbonFile = New Elegant.Ui.Ribbon()
        Me.BackstageView1 = New Elegant.Ui.BackstageView()
        Me.BackstageViewPage1 = New Elegant.Ui.BackstageViewPage()
        Me.ribTabControlOpen = New Elegant.Ui.TabControl()
        Me.TabPage1 = New Elegant.Ui.TabPage()
        Me.ListViewRecent = New System.Windows.Forms.ListView()
        Me.ImageListRecent = New System.Windows.Forms.ImageList(Me.components)
        Me.TabPage2 = New Elegant.Ui.TabPage()
        Me.Panel12 = New Elegant.Ui.Panel()
        Me.ribButOpenOK = New Elegant.Ui.Button()
        Me.RibbonTabTools = New Elegant.Ui.RibbonTabPage()
        Me.RibbonGroup13 = New Elegant.Ui.RibbonGroup()
        Me.butToggleSynchBrowsing = New Elegant.Ui.ToggleButton()
        Me.butToggleDirCompare = New Elegant.Ui.ToggleButton()
        Me.RibbonGroup8 = New Elegant.Ui.RibbonGroup()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.searchText = New Elegant.Ui.TextBox()
        Me.Label2 = New Elegant.Ui.Label()
        Me.RibbonTabPage1 = New Elegant.Ui.RibbonTabPage()
        Me.RibbonGroup2 = New Elegant.Ui.RibbonGroup()
        Me.contextualBoutonUploadLocal = New Elegant.Ui.Button()
        Me.contextualBoutonRenameLocal = New Elegant.Ui.Button()
        Me.contextualBoutonDeleteLocal = New Elegant.Ui.Button()
        Me.contextualBoutonExecuteLocal = New Elegant.Ui.Button()
        Me.RibbonGroup4 = New Elegant.Ui.RibbonGroup()
        Me.contextualBoutonRefreshLocal = New Elegant.Ui.Button()
        Me.contextualBoutonCreateNewFolderLocal = New Elegant.Ui.Button()
        Me.RibbonGroup11 = New Elegant.Ui.RibbonGroup()
        Me.boutonUploadSite = New Elegant.Ui.Button()
        Me.UpdateLocalFilesButton = New Elegant.Ui.Button()
        Me.RibbonTabPage2 = New Elegant.Ui.RibbonTabPage()
        Me.RibbonGroup3 = New Elegant.Ui.RibbonGroup()
        Me.contextualBoutonDownloadServer = New Elegant.Ui.Button()
        Me.contextualBoutonRenameServer = New Elegant.Ui.Button()
        Me.contextualBoutonDeleteServer = New Elegant.Ui.Button()
        Me.contextualBoutonExecuteServer = New Elegant.Ui.Button()
        Me.RibbonGroup7 = New Elegant.Ui.RibbonGroup()
        Me.contextualBoutonRefreshServer = New Elegant.Ui.Button()
        Me.contextualBoutonCreateNewFolderServer = New Elegant.Ui.Button()
        Me.RibbonGroup6 = New Elegant.Ui.RibbonGroup()
        Me.AdvandcedDelete = New Elegant.Ui.Button()
        Me.UpdateServerFilesButton = New Elegant.Ui.Button()
        Me.RibbonTabPageOptions = New Elegant.Ui.RibbonTabPage()
        Me.RibbonGroup14 = New Elegant.Ui.RibbonGroup()
        Me.butOptions = New Elegant.Ui.Button()
        Me.butHelp = New Elegant.Ui.Button()
        Me.butAbout = New Elegant.Ui.Button()
        Me.ContextMenuExtenderProvider1 = New Elegant.Ui.ContextMenuExtenderProvider(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.mnuLocalFiles = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuServerFiles = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RibbonGroup10 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroup5 = New Elegant.Ui.RibbonGroup()
        Me.RibbonTabPageLocal = New Elegant.Ui.RibbonTabPage()
        Me.RibbonTabPageLocalServer = New Elegant.Ui.RibbonTabPage()
        Me.RibbonGroup9 = New Elegant.Ui.RibbonGroup()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.BackstageViewSeparator3 = New Elegant.Ui.BackstageViewSeparator()
        Me.BackstageViewSeparator4 = New Elegant.Ui.BackstageViewSeparator()
        Me.ScreenTip1 = New Elegant.Ui.ScreenTip(Me.components)
        Me.TimerRemoteDrop = New System.Windows.Forms.Timer(Me.components)
        Me.UcExplorerBrowser1 = New FTPSiteManager2.UCExplorerBrowser()
        Me.LmSystemCombo1 = New FTPSiteManager2.LMSystemCombo()
        Me.butDownloadXP = New FTPSiteManager2.LMButtonXP()
        Me.butUploadXP = New FTPSiteManager2.LMButtonXP()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.StatusBar1.SuspendLayout()
        Me.StatusBarNotificationsArea1.SuspendLayout()
        Me.StatusBarPane2.SuspendLayout()
        Me.StatusBarControlsArea1.SuspendLayout()
        Me.StatusBarPane1.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.panelBtnsActionsXP.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.StatusBar2.SuspendLayout()
        Me.StatusBarNotificationsArea2.SuspendLayout()
        Me.StatusBarPane4.SuspendLayout()
        Me.StatusBarControlsArea2.SuspendLayout()
        Me.StatusBarPane3.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel5.SuspendLayout()
        CType(Me.RibbonTabConnection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RibbonTabConnection.SuspendLayout()
        CType(Me.RibbonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RibbonGroup1.SuspendLayout()
        CType(Me.RibbonGroup12, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RibbonGroup12.SuspendLayout()
        CType(Me.ApplicationMenu1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RibbonFile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BackstageView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BackstageViewPage1.SuspendLayout()
        CType(Me.ribTabControlOpen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel12.SuspendLayout()
        CType(Me.RibbonTabTools, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RibbonTabTools.SuspendLayout()
        CType(Me.RibbonGroup13, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RibbonGroup13.SuspendLayout()
        CType(Me.RibbonGroup8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RibbonGroup8.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.RibbonTabPage1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RibbonTabPage1.SuspendLayout()
        CType(Me.RibbonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RibbonGroup2.SuspendLayout()
        CType(Me.RibbonGroup4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RibbonGroup4.SuspendLayout()
        CType(Me.RibbonGroup11, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RibbonGroup11.SuspendLayout()
        CType(Me.RibbonTabPage2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RibbonTabPage2.SuspendLayout()
        CType(Me.RibbonGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RibbonGroup3.SuspendLayout()
        CType(Me.RibbonGroup7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RibbonGroup7.SuspendLayout()
        CType(Me.RibbonGroup6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RibbonGroup6.SuspendLayout()
        CType(Me.RibbonTabPageOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RibbonTabPageOptions.SuspendLayout()
        CType(Me.RibbonGroup14, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RibbonGroup14.SuspendLayout()
        CType(Me.RibbonGroup10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RibbonGroup5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RibbonTabPageLocal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RibbonTabPageLocal.SuspendLayout()
        CType(Me.RibbonTabPageLocalServer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RibbonGroup9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel10.SuspendLayout()
        CType(Me.butDownloadXP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.butUploadXP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer2
        '
        Me.SplitContainer2.BackColor = System.Drawing.Color.AliceBlue
        resources.ApplyResources(Me.SplitContainer2, "SplitContainer2")
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.UcExplorerBrowser1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.ListView1)
        '
        'ListView1
        '
        resources.ApplyResources(Me.ListView1, "ListView1")
        Me.ListView1.HideSelection = False
        Me.ListView1.LargeImageList = Me.ImageListBrowse
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'ImageListBrowse
        '
        Me.ImageListBrowse.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.ImageListBrowse, "ImageListBrowse")
        Me.ImageListBrowse.TransparentColor = System.Drawing.Color.Transparent
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel8)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer3)
        '
        'Panel8
        '
        Me.Panel8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel8.Controls.Add(Me.listLocal)
        Me.Panel8.Controls.Add(Me.Panel1)
        Me.Panel8.Controls.Add(Me.StatusBar1)
        resources.ApplyResources(Me.Panel8, "Panel8")
        Me.Panel8.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Panel8.Name = "Panel8"
        '
        'listLocal
        '
        Me.listLocal.AllowColumnReorder = True
        Me.listLocal.AllowDrop = True
        Me.listLocal.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.listLocal.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnLocalFile, Me.ColumnLocalSize, Me.ColumnLocalType, Me.ColumnLocalDate})
        resources.ApplyResources(Me.listLocal, "listLocal")
        Me.listLocal.FullRowSelect = True
        Me.listLocal.LabelEdit = True
        Me.listLocal.Name = "listLocal"
        Me.listLocal.UseCompatibleStateImageBehavior = False
        Me.listLocal.View = System.Windows.Forms.View.Details
        '
        'ColumnLocalFile
        '
        resources.ApplyResources(Me.ColumnLocalFile, "ColumnLocalFile")
        '
        'ColumnLocalSize
        '
        resources.ApplyResources(Me.ColumnLocalSize, "ColumnLocalSize")
        '
        'ColumnLocalType
        '
        resources.ApplyResources(Me.ColumnLocalType, "ColumnLocalType")
        '
        'ColumnLocalDate
        '
        resources.ApplyResources(Me.ColumnLocalDate, "ColumnLocalDate")
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel6)
        Me.Panel1.Controls.Add(Me.Panel4)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.LmSystemCombo1)
        resources.ApplyResources(Me.Panel6, "Panel6")
        Me.Panel6.Name = "Panel6"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.localViewStyle)
        Me.Panel4.Controls.Add(Me.butUpDirXP1)
        resources.ApplyResources(Me.Panel4, "Panel4")
        Me.Panel4.Name = "Panel4"
        '
        'localViewStyle
        '
        Me.localViewStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.localViewStyle.FormattingEnabled = True
        Me.localViewStyle.Items.AddRange(New Object() {resources.GetString("localViewStyle.Items"), resources.GetString("localViewStyle.Items1"), resources.GetString("localViewStyle.Items2"), resources.GetString("localViewStyle.Items3")})
        resources.ApplyResources(Me.localViewStyle, "localViewStyle")
        Me.localViewStyle.Name = "localViewStyle"
        Me.ScreenTip1.GetScreenTip(Me.localViewStyle).Caption = resources.GetString("resource.Caption")
        Me.ScreenTip1.GetScreenTip(Me.localViewStyle).Text = resources.GetString("resource.Text")
        '
        'butUpDirXP1
        '
        resources.ApplyResources(Me.butUpDirXP1, "butUpDirXP1")
        Me.butUpDirXP1.Image = Global.FTPSiteManager2.My.Resources.register.arrowleft_16x16
        Me.butUpDirXP1.Name = "butUpDirXP1"
        Me.ScreenTip1.GetScreenTip(Me.butUpDirXP1).Caption = resources.GetString("resource.Caption1")
        Me.ScreenTip1.GetScreenTip(Me.butUpDirXP1).Text = resources.GetString("resource.Text1")
        Me.butUpDirXP1.UseVisualStyleBackColor = True
        '
        'StatusBar1
        '
        Me.StatusBar1.Controls.Add(Me.StatusBarNotificationsArea1)
        Me.StatusBar1.Controls.Add(Me.StatusBarControlsArea1)
        Me.StatusBar1.ControlsArea = Me.StatusBarControlsArea1
        resources.ApplyResources(Me.StatusBar1, "StatusBar1")
        Me.StatusBar1.IntegrateWithForm = False
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.NotificationsArea = Me.StatusBarNotificationsArea1
        '
        'StatusBarNotificationsArea1
        '
        Me.StatusBarNotificationsArea1.Controls.Add(Me.StatusBarPane2)
        resources.ApplyResources(Me.StatusBarNotificationsArea1, "StatusBarNotificationsArea1")
        Me.StatusBarNotificationsArea1.Name = "StatusBarNotificationsArea1"
        '
        'StatusBarPane2
        '
        Me.StatusBarPane2.Controls.Add(Me.LabelLocal)
        resources.ApplyResources(Me.StatusBarPane2, "StatusBarPane2")
        Me.StatusBarPane2.Name = "StatusBarPane2"
        '
        'LabelLocal
        '
        resources.ApplyResources(Me.LabelLocal, "LabelLocal")
        Me.LabelLocal.Name = "LabelLocal"
        '
        'StatusBarControlsArea1
        '
        Me.StatusBarControlsArea1.Controls.Add(Me.StatusBarPane1)
        resources.ApplyResources(Me.StatusBarControlsArea1, "StatusBarControlsArea1")
        Me.StatusBarControlsArea1.Name = "StatusBarControlsArea1"
        '
        'StatusBarPane1
        '
        Me.StatusBarPane1.Controls.Add(Me.LabelNumberLocal)
        resources.ApplyResources(Me.StatusBarPane1, "StatusBarPane1")
        Me.StatusBarPane1.Name = "StatusBarPane1"
        '
        'LabelNumberLocal
        '
        resources.ApplyResources(Me.LabelNumberLocal, "LabelNumberLocal")
        Me.LabelNumberLocal.Name = "LabelNumberLocal"
        '
        'SplitContainer3
        '
        resources.ApplyResources(Me.SplitContainer3, "SplitContainer3")
        Me.SplitContainer3.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer3.Name = "SplitContainer3"
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.panelBtnsActionsXP)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.Panel9)
        '
        'panelBtnsActionsXP
        '
        Me.panelBtnsActionsXP.Controls.Add(Me.butDownloadXP)
        Me.panelBtnsActionsXP.Controls.Add(Me.butUploadXP)
        resources.ApplyResources(Me.panelBtnsActionsXP, "panelBtnsActionsXP")
        Me.panelBtnsActionsXP.Name = "panelBtnsActionsXP"
        '
        'imgToolbars
        '
        Me.imgToolbars.ImageStream = CType(resources.GetObject("imgToolbars.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgToolbars.TransparentColor = System.Drawing.Color.Fuchsia
        Me.imgToolbars.Images.SetKeyName(0, "")
        Me.imgToolbars.Images.SetKeyName(1, "")
        '
        'Panel9
        '
        Me.Panel9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel9.Controls.Add(Me.listServer)
        Me.Panel9.Controls.Add(Me.StatusBar2)
        Me.Panel9.Controls.Add(Me.Panel3)
        resources.ApplyResources(Me.Panel9, "Panel9")
        Me.Panel9.ForeColor = System.Drawing.Color.Transparent
        Me.Panel9.Name = "Panel9"
        '
        'listServer
        '
        Me.listServer.AllowColumnReorder = True
        Me.listServer.AllowDrop = True
        Me.listServer.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.listServer.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnServerFile, Me.ColumnServerSize, Me.ColumnServerType, Me.ColumnServerDate})
        resources.ApplyResources(Me.listServer, "listServer")
        Me.listServer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.listServer.FullRowSelect = True
        Me.listServer.LabelEdit = True
        Me.listServer.Name = "listServer"
        Me.listServer.UseCompatibleStateImageBehavior = False
        Me.listServer.View = System.Windows.Forms.View.Details
        '
        'ColumnServerFile
        '
        resources.ApplyResources(Me.ColumnServerFile, "ColumnServerFile")
        '
        'ColumnServerSize
        '
        resources.ApplyResources(Me.ColumnServerSize, "ColumnServerSize")
        '
        'ColumnServerType
        '
        resources.ApplyResources(Me.ColumnServerType, "ColumnServerType")
        '
        'ColumnServerDate
        '
        resources.ApplyResources(Me.ColumnServerDate, "ColumnServerDate")
        '
        'StatusBar2
        '
        Me.StatusBar2.Controls.Add(Me.StatusBarNotificationsArea2)
        Me.StatusBar2.Controls.Add(Me.StatusBarControlsArea2)
        Me.StatusBar2.ControlsArea = Me.StatusBarControlsArea2
        resources.ApplyResources(Me.StatusBar2, "StatusBar2")
        Me.StatusBar2.IntegrateWithForm = False
        Me.StatusBar2.Name = "StatusBar2"
        Me.StatusBar2.NotificationsArea = Me.StatusBarNotificationsArea2
        '
        'StatusBarNotificationsArea2
        '
        Me.StatusBarNotificationsArea2.Controls.Add(Me.StatusBarPane4)
        resources.ApplyResources(Me.StatusBarNotificationsArea2, "StatusBarNotificationsArea2")
        Me.StatusBarNotificationsArea2.Name = "StatusBarNotificationsArea2"
        '
        'StatusBarPane4
        '
        Me.StatusBarPane4.Controls.Add(Me.LabelServer)
        resources.ApplyResources(Me.StatusBarPane4, "StatusBarPane4")
        Me.StatusBarPane4.Name = "StatusBarPane4"
        '
        'LabelServer
        '
        resources.ApplyResources(Me.LabelServer, "LabelServer")
        Me.LabelServer.Name = "LabelServer"
        '
        'StatusBarControlsArea2
        '
        Me.StatusBarControlsArea2.Controls.Add(Me.StatusBarPane3)
        resources.ApplyResources(Me.StatusBarControlsArea2, "StatusBarControlsArea2")
        Me.StatusBarControlsArea2.Name = "StatusBarControlsArea2"
        '
        'StatusBarPane3
        '
        Me.StatusBarPane3.Controls.Add(Me.LabelNumberServer)
        resources.ApplyResources(Me.StatusBarPane3, "StatusBarPane3")
        Me.StatusBarPane3.Name = "StatusBarPane3"
        '
        'LabelNumberServer
        '
        resources.ApplyResources(Me.LabelNumberServer, "LabelNumberServer")
        Me.LabelNumberServer.Name = "LabelNumberServer"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Panel7)
        Me.Panel3.Controls.Add(Me.Panel5)
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Name = "Panel3"
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.cboRemoteDir)
        resources.ApplyResources(Me.Panel7, "Panel7")
        Me.Panel7.Name = "Panel7"
        '
        'cboRemoteDir
        '
        resources.ApplyResources(Me.cboRemoteDir, "cboRemoteDir")
        Me.cboRemoteDir.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRemoteDir.FormattingEnabled = True
        Me.cboRemoteDir.Items.AddRange(New Object() {resources.GetString("cboRemoteDir.Items")})
        Me.cboRemoteDir.Name = "cboRemoteDir"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.serverViewStyle)
        Me.Panel5.Controls.Add(Me.butUpDirRemoteXP1)
        resources.ApplyResources(Me.Panel5, "Panel5")
        Me.Panel5.Name = "Panel5"
        '
        'serverViewStyle
        '
        Me.serverViewStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.serverViewStyle.FormattingEnabled = True
        Me.serverViewStyle.Items.AddRange(New Object() {resources.GetString("serverViewStyle.Items"), resources.GetString("serverViewStyle.Items1"), resources.GetString("serverViewStyle.Items2"), resources.GetString("serverViewStyle.Items3")})
        resources.ApplyResources(Me.serverViewStyle, "serverViewStyle")
        Me.serverViewStyle.Name = "serverViewStyle"
        Me.ScreenTip1.GetScreenTip(Me.serverViewStyle).Caption = resources.GetString("resource.Caption2")
        Me.ScreenTip1.GetScreenTip(Me.serverViewStyle).Text = resources.GetString("resource.Text2")
        '
        'butUpDirRemoteXP1
        '
        resources.ApplyResources(Me.butUpDirRemoteXP1, "butUpDirRemoteXP1")
        Me.butUpDirRemoteXP1.Image = Global.FTPSiteManager2.My.Resources.register.arrowleft_16x16
        Me.butUpDirRemoteXP1.Name = "butUpDirRemoteXP1"
        Me.ScreenTip1.GetScreenTip(Me.butUpDirRemoteXP1).Caption = resources.GetString("resource.Caption3")
        Me.ScreenTip1.GetScreenTip(Me.butUpDirRemoteXP1).Text = resources.GetString("resource.Text3")
        Me.butUpDirRemoteXP1.UseVisualStyleBackColor = True
        '
        'RibbonTabConnection
        '
        Me.RibbonTabConnection.Controls.Add(Me.RibbonGroup1)
        Me.RibbonTabConnection.Controls.Add(Me.RibbonGroup12)
        resources.ApplyResources(Me.RibbonTabConnection, "RibbonTabConnection")
        Me.RibbonTabConnection.KeyTip = "C"
        Me.RibbonTabConnection.Name = "RibbonTabConnection"
        '
        'RibbonGroup1
        '
        Me.RibbonGroup1.Controls.Add(Me.boutonConnect)
        Me.RibbonGroup1.Controls.Add(Me.Separator3)
        Me.RibbonGroup1.Controls.Add(Me.boutonDisconnect)
        Me.RibbonGroup1.Controls.Add(Me.Separator1)
        Me.RibbonGroup1.Controls.Add(Me.boutonRemove)
        Me.RibbonGroup1.Controls.Add(Me.Separator2)
        Me.RibbonGroup1.Controls.Add(Me.boutonProperties)
        resources.ApplyResources(Me.RibbonGroup1, "RibbonGroup1")
        Me.RibbonGroup1.Name = "RibbonGroup1"
        '
        'boutonConnect
        '
        resources.ApplyResources(Me.boutonConnect, "boutonConnect")
        Me.boutonConnect.CommandName = "Connect"
        Me.boutonConnect.Id = "c1b95b70-5cdf-405a-9f5b-900b8ff916a7"
        Me.boutonConnect.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.connect_32x32), New Elegant.Ui.ControlImage("Default", Global.FTPSiteManager2.My.Resources.register.connect_32x32)})
        Me.boutonConnect.Name = "boutonConnect"
        Me.boutonConnect.ScreenTip.Caption = resources.GetString("boutonConnect.ScreenTip.Caption")
        Me.boutonConnect.ScreenTip.Text = resources.GetString("boutonConnect.ScreenTip.Text")
        Me.boutonConnect.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.connect_16x16), New Elegant.Ui.ControlImage("Default", Global.FTPSiteManager2.My.Resources.register.connect_16x16)})
        Me.boutonConnect.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.boutonConnect, resources.GetString("boutonConnect.ToolTip"))
        '
        'Separator3
        '
        Me.Separator3.Id = "03ed191c-664f-440a-a322-76d76a8e1bc3"
        resources.ApplyResources(Me.Separator3, "Separator3")
        Me.Separator3.Name = "Separator3"
        '
        'boutonDisconnect
        '
        Me.boutonDisconnect.CommandName = "Disconnect"
        Me.boutonDisconnect.Id = "e24e8c23-2c28-450b-ad46-54ae42a01557"
        Me.boutonDisconnect.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.disconnect_32x32), New Elegant.Ui.ControlImage("Default", Global.FTPSiteManager2.My.Resources.register.disconnect_32x32)})
        resources.ApplyResources(Me.boutonDisconnect, "boutonDisconnect")
        Me.boutonDisconnect.Name = "boutonDisconnect"
        Me.boutonDisconnect.ScreenTip.Caption = resources.GetString("boutonDisconnect.ScreenTip.Caption")
        Me.boutonDisconnect.ScreenTip.Text = resources.GetString("boutonDisconnect.ScreenTip.Text")
        Me.boutonDisconnect.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.disconnect_16x16), New Elegant.Ui.ControlImage("Default", Global.FTPSiteManager2.My.Resources.register.disconnect_16x16)})
        '
        'Separator1
        '
        Me.Separator1.Id = "009466ef-4c36-49cf-9b91-8bc65cf36ea0"
        resources.ApplyResources(Me.Separator1, "Separator1")
        Me.Separator1.Name = "Separator1"
        '
        'boutonRemove
        '
        Me.boutonRemove.Id = "596dcda1-7d97-4c3a-b114-4f505ed32ce9"
        Me.boutonRemove.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Default", Global.FTPSiteManager2.My.Resources.register.deleteconnexion_32x32), New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.deleteconnexion_32x32)})
        resources.ApplyResources(Me.boutonRemove, "boutonRemove")
        Me.boutonRemove.Name = "boutonRemove"
        Me.boutonRemove.ScreenTip.Caption = resources.GetString("boutonRemove.ScreenTip.Caption")
        Me.boutonRemove.ScreenTip.Text = resources.GetString("boutonRemove.ScreenTip.Text")
        '
        'Separator2
        '
        Me.Separator2.Id = "519627f4-0181-45ec-9149-4543336e8e0d"
        resources.ApplyResources(Me.Separator2, "Separator2")
        Me.Separator2.Name = "Separator2"
        '
        'boutonProperties
        '
        Me.boutonProperties.Id = "7e060cf7-df4b-4f38-9b4e-adf846151641"
        Me.boutonProperties.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Default", Global.FTPSiteManager2.My.Resources.register.propertiesconnexion_32x32), New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.propertiesconnexion_32x32)})
        resources.ApplyResources(Me.boutonProperties, "boutonProperties")
        Me.boutonProperties.Name = "boutonProperties"
        Me.boutonProperties.ScreenTip.Caption = resources.GetString("boutonProperties.ScreenTip.Caption")
        Me.boutonProperties.ScreenTip.Text = resources.GetString("boutonProperties.ScreenTip.Text")
        '
        'RibbonGroup12
        '
        Me.RibbonGroup12.Controls.Add(Me.boutonAdd)
        resources.ApplyResources(Me.RibbonGroup12, "RibbonGroup12")
        Me.RibbonGroup12.Name = "RibbonGroup12"
        '
        'boutonAdd
        '
        resources.ApplyResources(Me.boutonAdd, "boutonAdd")
        Me.boutonAdd.Id = "166e6f14-b8d0-4424-8043-24ab14304e1a"
        Me.boutonAdd.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Default", CType(resources.GetObject("boutonAdd.LargeImages.Images"), System.Drawing.Image)), New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.addconnexion_32x32)})
        Me.boutonAdd.Name = "boutonAdd"
        Me.boutonAdd.ScreenTip.Caption = resources.GetString("boutonAdd.ScreenTip.Caption")
        Me.boutonAdd.ScreenTip.Text = resources.GetString("boutonAdd.ScreenTip.Text")
        '
        'formFrameSkinner
        '
        Me.formFrameSkinner.Form = Me
        '
        'ApplicationMenu1
        '
        Me.ApplicationMenu1.ContentMinimumHeight = 0
        Me.ApplicationMenu1.KeepPopupsWithOffsetPlacementWithinPlacementArea = False
        Me.ApplicationMenu1.PlacementMode = Elegant.Ui.PopupPlacementMode.BottomLeftCornerOrTopLeftCorner
        Me.ApplicationMenu1.Size = New System.Drawing.Size(100, 100)
        '
        'ToggleButton1
        '
        Me.ToggleButton1.Id = "9df325c9-5128-43bc-87b5-e719da0d378f"
        resources.ApplyResources(Me.ToggleButton1, "ToggleButton1")
        Me.ToggleButton1.Name = "ToggleButton1"
        '
        'RibbonFile
        '
        Me.RibbonFile.AllowRibbonContextMenu = False
        Me.RibbonFile.ApplicationButtonKeyTip = "F"
        Me.RibbonFile.ApplicationButtonStyle = Elegant.Ui.RibbonApplicationButtonStyle.CompactView
        resources.ApplyResources(Me.RibbonFile, "RibbonFile")
        Me.RibbonFile.BackstageView = Me.BackstageView1
        Me.RibbonFile.CommandName = "Download"
        Me.RibbonFile.CurrentTabPage = Me.RibbonTabConnection
        Me.RibbonFile.FrequentlyAddedToQuickAccessToolbarControls.AddRange(New Elegant.Ui.Control() {Me.boutonDisconnect, Me.boutonConnect})
        Me.RibbonFile.Id = "06658fb4-de30-4993-877c-ff62ead4ee61"
        Me.RibbonFile.Name = "RibbonFile"
        Me.RibbonFile.QuickAccessToolbarCustomizationDialogEnabled = False
        Me.RibbonFile.QuickAccessToolbarCustomizationEnabled = False
        Me.RibbonFile.QuickAccessToolbarDropDownVisible = False
        Me.RibbonFile.TabPages.AddRange(New Elegant.Ui.RibbonTabPage() {Me.RibbonTabConnection, Me.RibbonTabTools, Me.RibbonTabPage1, Me.RibbonTabPage2, Me.RibbonTabPageOptions})
        '
        'BackstageView1
        '
        Me.BackstageView1.CurrentPage = Me.BackstageViewPage1
        Me.BackstageView1.Id = "026a1b05-3e07-4c62-b41c-91fcb21bc8a9"
        Me.BackstageView1.Items.AddRange(New System.Windows.Forms.Control() {Me.BackstageViewPage1})
        resources.ApplyResources(Me.BackstageView1, "BackstageView1")
        Me.BackstageView1.Name = "BackstageView1"
        Me.BackstageView1.NavigationBarMaximumWidth = 150
        Me.BackstageView1.NavigationBarMinimumWidth = 150
        Me.BackstageView1.Style = Elegant.Ui.BackstageViewStyle.Office2013
        '
        'BackstageViewPage1
        '
        Me.BackstageViewPage1.Controls.Add(Me.ribTabControlOpen)
        Me.BackstageViewPage1.Controls.Add(Me.Panel12)
        resources.ApplyResources(Me.BackstageViewPage1, "BackstageViewPage1")
        Me.BackstageViewPage1.Name = "BackstageViewPage1"
        '
        'ribTabControlOpen
        '
        Me.ribTabControlOpen.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.ribTabControlOpen, "ribTabControlOpen")
        Me.ribTabControlOpen.ItemSize = New System.Drawing.Size(250, 40)
        Me.ribTabControlOpen.Name = "ribTabControlOpen"
        Me.ribTabControlOpen.SelectedTabPage = Me.TabPage1
        Me.ribTabControlOpen.TabImageDisplayMode = Elegant.Ui.TabImageDisplayMode.LeftOfLabel
        Me.ribTabControlOpen.TabMeasureMode = Elegant.Ui.TabMeasureMode.InnerContent
        Me.ribTabControlOpen.TabPages.AddRange(New Elegant.Ui.TabPage() {Me.TabPage1, Me.TabPage2})
        '
        'TabPage1
        '
        Me.TabPage1.ActiveControl = Nothing
        Me.TabPage1.Controls.Add(Me.ListViewRecent)
        Me.TabPage1.KeyTip = Nothing
        Me.TabPage1.Name = "TabPage1"
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        '
        'ListViewRecent
        '
        resources.ApplyResources(Me.ListViewRecent, "ListViewRecent")
        Me.ListViewRecent.HideSelection = False
        Me.ListViewRecent.LargeImageList = Me.ImageListRecent
        Me.ListViewRecent.MultiSelect = False
        Me.ListViewRecent.Name = "ListViewRecent"
        Me.ListViewRecent.UseCompatibleStateImageBehavior = False
        '
        'ImageListRecent
        '
        Me.ImageListRecent.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.ImageListRecent, "ImageListRecent")
        Me.ImageListRecent.TransparentColor = System.Drawing.Color.Transparent
        '
        'TabPage2
        '
        Me.TabPage2.ActiveControl = Nothing
        Me.TabPage2.Controls.Add(Me.SplitContainer2)
        Me.TabPage2.KeyTip = Nothing
        Me.TabPage2.Name = "TabPage2"
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        '
        'Panel12
        '
        Me.Panel12.BackColor = System.Drawing.Color.AliceBlue
        Me.Panel12.Controls.Add(Me.ribButOpenOK)
        resources.ApplyResources(Me.Panel12, "Panel12")
        Me.Panel12.Name = "Panel12"
        '
        'ribButOpenOK
        '
        Me.ribButOpenOK.Id = "d781e4f8-eb2c-4073-ab51-38147a26cd09"
        resources.ApplyResources(Me.ribButOpenOK, "ribButOpenOK")
        Me.ribButOpenOK.Name = "ribButOpenOK"
        '
        'RibbonTabTools
        '
        Me.RibbonTabTools.Controls.Add(Me.RibbonGroup13)
        Me.RibbonTabTools.Controls.Add(Me.RibbonGroup8)
        resources.ApplyResources(Me.RibbonTabTools, "RibbonTabTools")
        Me.RibbonTabTools.KeyTip = "T"
        Me.RibbonTabTools.Name = "RibbonTabTools"
        '
        'RibbonGroup13
        '
        Me.RibbonGroup13.Controls.Add(Me.butToggleSynchBrowsing)
        Me.RibbonGroup13.Controls.Add(Me.butToggleDirCompare)
        resources.ApplyResources(Me.RibbonGroup13, "RibbonGroup13")
        Me.RibbonGroup13.Name = "RibbonGroup13"
        '
        'butToggleSynchBrowsing
        '
        Me.butToggleSynchBrowsing.Id = "655c3876-e671-4d0c-be5b-b49dabebf4f9"
        Me.butToggleSynchBrowsing.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.about_32x321)})
        resources.ApplyResources(Me.butToggleSynchBrowsing, "butToggleSynchBrowsing")
        Me.butToggleSynchBrowsing.Name = "butToggleSynchBrowsing"
        '
        'butToggleDirCompare
        '
        Me.butToggleDirCompare.Id = "71870f07-c0ad-4b29-a93f-1d4348ee1d94"
        Me.butToggleDirCompare.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.about_32x322)})
        resources.ApplyResources(Me.butToggleDirCompare, "butToggleDirCompare")
        Me.butToggleDirCompare.Name = "butToggleDirCompare"
        '
        'RibbonGroup8
        '
        Me.RibbonGroup8.Controls.Add(Me.Panel2)
        resources.ApplyResources(Me.RibbonGroup8, "RibbonGroup8")
        Me.RibbonGroup8.Name = "RibbonGroup8"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Controls.Add(Me.searchText)
        Me.Panel2.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'searchText
        '
        Me.searchText.CommandName = ""
        Me.searchText.Id = "ce36b5cd-7852-4fd3-a22b-20d3122b908b"
        resources.ApplyResources(Me.searchText, "searchText")
        Me.searchText.Name = "searchText"
        Me.searchText.ScreenTip.Caption = resources.GetString("searchText.ScreenTip.Caption")
        Me.searchText.ScreenTip.Text = resources.GetString("searchText.ScreenTip.Text")
        Me.searchText.TextEditorWidth = 139
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'RibbonTabPage1
        '
        Me.RibbonTabPage1.Controls.Add(Me.RibbonGroup2)
        Me.RibbonTabPage1.Controls.Add(Me.RibbonGroup4)
        Me.RibbonTabPage1.Controls.Add(Me.RibbonGroup11)
        resources.ApplyResources(Me.RibbonTabPage1, "RibbonTabPage1")
        Me.RibbonTabPage1.KeyTip = Nothing
        Me.RibbonTabPage1.Name = "RibbonTabPage1"
        '
        'RibbonGroup2
        '
        Me.RibbonGroup2.Controls.Add(Me.contextualBoutonUploadLocal)
        Me.RibbonGroup2.Controls.Add(Me.contextualBoutonRenameLocal)
        Me.RibbonGroup2.Controls.Add(Me.contextualBoutonDeleteLocal)
        Me.RibbonGroup2.Controls.Add(Me.contextualBoutonExecuteLocal)
        resources.ApplyResources(Me.RibbonGroup2, "RibbonGroup2")
        Me.RibbonGroup2.Name = "RibbonGroup2"
        '
        'contextualBoutonUploadLocal
        '
        resources.ApplyResources(Me.contextualBoutonUploadLocal, "contextualBoutonUploadLocal")
        Me.contextualBoutonUploadLocal.CommandName = "Upload"
        Me.contextualBoutonUploadLocal.Id = "70f0c392-47d4-4145-baeb-2330650e4f72"
        Me.contextualBoutonUploadLocal.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.fileupload_32x32)})
        Me.contextualBoutonUploadLocal.Name = "contextualBoutonUploadLocal"
        Me.contextualBoutonUploadLocal.ScreenTip.Caption = resources.GetString("contextualBoutonUploadLocal.ScreenTip.Caption")
        Me.contextualBoutonUploadLocal.ScreenTip.Text = resources.GetString("contextualBoutonUploadLocal.ScreenTip.Text")
        Me.contextualBoutonUploadLocal.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.fileupload_16x16), New Elegant.Ui.ControlImage("Default", Global.FTPSiteManager2.My.Resources.register.fileupload_16x16)})
        '
        'contextualBoutonRenameLocal
        '
        Me.contextualBoutonRenameLocal.Id = "61f83fbe-ecfd-41cf-b9e2-61ed9813772b"
        Me.contextualBoutonRenameLocal.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("contextualBoutonRenameLocal.LargeImages.Images"), System.Drawing.Image))})
        resources.ApplyResources(Me.contextualBoutonRenameLocal, "contextualBoutonRenameLocal")
        Me.contextualBoutonRenameLocal.Name = "contextualBoutonRenameLocal"
        Me.contextualBoutonRenameLocal.ScreenTip.Caption = resources.GetString("contextualBoutonRenameLocal.ScreenTip.Caption")
        Me.contextualBoutonRenameLocal.ScreenTip.Text = resources.GetString("contextualBoutonRenameLocal.ScreenTip.Text")
        Me.contextualBoutonRenameLocal.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.filerename_16x16), New Elegant.Ui.ControlImage("Default", Global.FTPSiteManager2.My.Resources.register.filerename_16x16)})
        '
        'contextualBoutonDeleteLocal
        '
        resources.ApplyResources(Me.contextualBoutonDeleteLocal, "contextualBoutonDeleteLocal")
        Me.contextualBoutonDeleteLocal.Id = "83d89ca9-87d9-415d-a09a-fbe937bf1424"
        Me.contextualBoutonDeleteLocal.InformativenessFixedLevel = "Elegant.Ui.RibbonGroupButtonInformativenessLevel:LargeImageWithText"
        Me.contextualBoutonDeleteLocal.InformativenessMinimumLevel = "Elegant.Ui.RibbonGroupButtonInformativenessLevel:LargeImageWithText"
        Me.contextualBoutonDeleteLocal.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("contextualBoutonDeleteLocal.LargeImages.Images"), System.Drawing.Image))})
        Me.contextualBoutonDeleteLocal.Name = "contextualBoutonDeleteLocal"
        Me.contextualBoutonDeleteLocal.ScreenTip.Caption = resources.GetString("contextualBoutonDeleteLocal.ScreenTip.Caption")
        Me.contextualBoutonDeleteLocal.ScreenTip.Text = resources.GetString("contextualBoutonDeleteLocal.ScreenTip.Text")
        Me.contextualBoutonDeleteLocal.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.filedelete_16x16), New Elegant.Ui.ControlImage("Default", Global.FTPSiteManager2.My.Resources.register.filedelete_16x16)})
        '
        'contextualBoutonExecuteLocal
        '
        Me.contextualBoutonExecuteLocal.Id = "a7c0a685-b1c1-45de-a9a5-83f5b20d63b2"
        Me.contextualBoutonExecuteLocal.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.fileexecute_32x32)})
        resources.ApplyResources(Me.contextualBoutonExecuteLocal, "contextualBoutonExecuteLocal")
        Me.contextualBoutonExecuteLocal.Name = "contextualBoutonExecuteLocal"
        Me.contextualBoutonExecuteLocal.ScreenTip.Caption = resources.GetString("contextualBoutonExecuteLocal.ScreenTip.Caption")
        Me.contextualBoutonExecuteLocal.ScreenTip.Text = resources.GetString("contextualBoutonExecuteLocal.ScreenTip.Text")
        Me.contextualBoutonExecuteLocal.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Default", Global.FTPSiteManager2.My.Resources.register.fileexecute_16x16), New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.fileexecute_16x16)})
        '
        'RibbonGroup4
        '
        Me.RibbonGroup4.Controls.Add(Me.contextualBoutonRefreshLocal)
        Me.RibbonGroup4.Controls.Add(Me.contextualBoutonCreateNewFolderLocal)
        resources.ApplyResources(Me.RibbonGroup4, "RibbonGroup4")
        Me.RibbonGroup4.Name = "RibbonGroup4"
        '
        'contextualBoutonRefreshLocal
        '
        resources.ApplyResources(Me.contextualBoutonRefreshLocal, "contextualBoutonRefreshLocal")
        Me.contextualBoutonRefreshLocal.Id = "8d927781-e0ae-4bc4-b690-ef7a5f6cbc96"
        Me.contextualBoutonRefreshLocal.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.file_refresh_32x32)})
        Me.contextualBoutonRefreshLocal.Name = "contextualBoutonRefreshLocal"
        Me.contextualBoutonRefreshLocal.ScreenTip.Caption = resources.GetString("contextualBoutonRefreshLocal.ScreenTip.Caption")
        Me.contextualBoutonRefreshLocal.ScreenTip.Text = resources.GetString("contextualBoutonRefreshLocal.ScreenTip.Text")
        Me.contextualBoutonRefreshLocal.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.refresh_16x16), New Elegant.Ui.ControlImage("Default", Global.FTPSiteManager2.My.Resources.register.refresh_16x16)})
        '
        'contextualBoutonCreateNewFolderLocal
        '
        resources.ApplyResources(Me.contextualBoutonCreateNewFolderLocal, "contextualBoutonCreateNewFolderLocal")
        Me.contextualBoutonCreateNewFolderLocal.Id = "ac96f51b-523b-4a9e-b5a5-c3020dae34e7"
        Me.contextualBoutonCreateNewFolderLocal.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("contextualBoutonCreateNewFolderLocal.LargeImages.Images"), System.Drawing.Image))})
        Me.contextualBoutonCreateNewFolderLocal.Name = "contextualBoutonCreateNewFolderLocal"
        Me.contextualBoutonCreateNewFolderLocal.ScreenTip.Caption = resources.GetString("contextualBoutonCreateNewFolderLocal.ScreenTip.Caption")
        Me.contextualBoutonCreateNewFolderLocal.ScreenTip.Text = resources.GetString("contextualBoutonCreateNewFolderLocal.ScreenTip.Text")
        Me.contextualBoutonCreateNewFolderLocal.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.filefolder_16x16), New Elegant.Ui.ControlImage("Default", Global.FTPSiteManager2.My.Resources.register.filefolder_16x16)})
        '
        'RibbonGroup11
        '
        Me.RibbonGroup11.Controls.Add(Me.boutonUploadSite)
        Me.RibbonGroup11.Controls.Add(Me.UpdateLocalFilesButton)
        resources.ApplyResources(Me.RibbonGroup11, "RibbonGroup11")
        Me.RibbonGroup11.Name = "RibbonGroup11"
        '
        'boutonUploadSite
        '
        Me.boutonUploadSite.Id = "91eb98fd-ace3-4db0-88a5-809b02f84dc2"
        Me.boutonUploadSite.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Default", Global.FTPSiteManager2.My.Resources.register.uploadsite_32x32), New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.uploadsite_32x32)})
        resources.ApplyResources(Me.boutonUploadSite, "boutonUploadSite")
        Me.boutonUploadSite.Name = "boutonUploadSite"
        Me.boutonUploadSite.ScreenTip.Caption = resources.GetString("boutonUploadSite.ScreenTip.Caption")
        Me.boutonUploadSite.ScreenTip.Text = resources.GetString("boutonUploadSite.ScreenTip.Text")
        '
        'UpdateLocalFilesButton
        '
        Me.UpdateLocalFilesButton.Id = "969c9a99-b34b-4d02-965c-b00a292f2fbd"
        Me.UpdateLocalFilesButton.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.updatelocalerfile_32x32), New Elegant.Ui.ControlImage("Default", Global.FTPSiteManager2.My.Resources.register.updatelocalerfile_32x32)})
        resources.ApplyResources(Me.UpdateLocalFilesButton, "UpdateLocalFilesButton")
        Me.UpdateLocalFilesButton.Name = "UpdateLocalFilesButton"
        Me.UpdateLocalFilesButton.ScreenTip.Caption = resources.GetString("UpdateLocalFilesButton.ScreenTip.Caption")
        Me.UpdateLocalFilesButton.ScreenTip.Text = resources.GetString("UpdateLocalFilesButton.ScreenTip.Text")
        Me.UpdateLocalFilesButton.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.updatelocalerfile_16x16), New Elegant.Ui.ControlImage("Default", Global.FTPSiteManager2.My.Resources.register.updatelocalerfile_16x16)})
        '
        'RibbonTabPage2
        '
        Me.RibbonTabPage2.Controls.Add(Me.RibbonGroup3)
        Me.RibbonTabPage2.Controls.Add(Me.RibbonGroup7)
        Me.RibbonTabPage2.Controls.Add(Me.RibbonGroup6)
        resources.ApplyResources(Me.RibbonTabPage2, "RibbonTabPage2")
        Me.RibbonTabPage2.KeyTip = Nothing
        Me.RibbonTabPage2.Name = "RibbonTabPage2"
        '
        'RibbonGroup3
        '
        Me.RibbonGroup3.Controls.Add(Me.contextualBoutonDownloadServer)
        Me.RibbonGroup3.Controls.Add(Me.contextualBoutonRenameServer)
        Me.RibbonGroup3.Controls.Add(Me.contextualBoutonDeleteServer)
        Me.RibbonGroup3.Controls.Add(Me.contextualBoutonExecuteServer)
        resources.ApplyResources(Me.RibbonGroup3, "RibbonGroup3")
        Me.RibbonGroup3.Name = "RibbonGroup3"
        '
        'contextualBoutonDownloadServer
        '
        resources.ApplyResources(Me.contextualBoutonDownloadServer, "contextualBoutonDownloadServer")
        Me.contextualBoutonDownloadServer.CommandName = "Download"
        Me.contextualBoutonDownloadServer.Id = "fc24201e-c98b-4abe-bc09-f41bafabcc4d"
        Me.contextualBoutonDownloadServer.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.serverdownload_32x32)})
        Me.contextualBoutonDownloadServer.Name = "contextualBoutonDownloadServer"
        Me.contextualBoutonDownloadServer.ScreenTip.Caption = resources.GetString("contextualBoutonDownloadServer.ScreenTip.Caption")
        Me.contextualBoutonDownloadServer.ScreenTip.Text = resources.GetString("contextualBoutonDownloadServer.ScreenTip.Text")
        Me.contextualBoutonDownloadServer.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.serverdownload_16x16), New Elegant.Ui.ControlImage("Default", Global.FTPSiteManager2.My.Resources.register.serverdownload_16x16)})
        '
        'contextualBoutonRenameServer
        '
        Me.contextualBoutonRenameServer.Id = "9ef97a44-1c6b-4f1e-8fbf-5eedf6217ec6"
        Me.contextualBoutonRenameServer.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.serverrename_32x32)})
        resources.ApplyResources(Me.contextualBoutonRenameServer, "contextualBoutonRenameServer")
        Me.contextualBoutonRenameServer.Name = "contextualBoutonRenameServer"
        Me.contextualBoutonRenameServer.ScreenTip.Caption = resources.GetString("contextualBoutonRenameServer.ScreenTip.Caption")
        Me.contextualBoutonRenameServer.ScreenTip.Text = resources.GetString("contextualBoutonRenameServer.ScreenTip.Text")
        Me.contextualBoutonRenameServer.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Default", Global.FTPSiteManager2.My.Resources.register.serverrename_16x16), New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.serverrename_16x16)})
        '
        'contextualBoutonDeleteServer
        '
        resources.ApplyResources(Me.contextualBoutonDeleteServer, "contextualBoutonDeleteServer")
        Me.contextualBoutonDeleteServer.Id = "f61d9f2e-02f8-40eb-a545-f97c466add44"
        Me.contextualBoutonDeleteServer.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.serverdelete_32x32)})
        Me.contextualBoutonDeleteServer.Name = "contextualBoutonDeleteServer"
        Me.contextualBoutonDeleteServer.ScreenTip.Caption = resources.GetString("contextualBoutonDeleteServer.ScreenTip.Caption")
        Me.contextualBoutonDeleteServer.ScreenTip.Text = resources.GetString("contextualBoutonDeleteServer.ScreenTip.Text")
        Me.contextualBoutonDeleteServer.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.serverdelete_16x16), New Elegant.Ui.ControlImage("Default", Global.FTPSiteManager2.My.Resources.register.serverdelete_16x16)})
        '
        'contextualBoutonExecuteServer
        '
        Me.contextualBoutonExecuteServer.Id = "b46016ed-32c6-40cc-bdc6-72abf34cc002"
        Me.contextualBoutonExecuteServer.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.serverexecute_32x32)})
        resources.ApplyResources(Me.contextualBoutonExecuteServer, "contextualBoutonExecuteServer")
        Me.contextualBoutonExecuteServer.Name = "contextualBoutonExecuteServer"
        Me.contextualBoutonExecuteServer.ScreenTip.Caption = resources.GetString("contextualBoutonExecuteServer.ScreenTip.Caption")
        Me.contextualBoutonExecuteServer.ScreenTip.Text = resources.GetString("contextualBoutonExecuteServer.ScreenTip.Text")
        Me.contextualBoutonExecuteServer.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.serverexecute_16x16), New Elegant.Ui.ControlImage("Default", Global.FTPSiteManager2.My.Resources.register.serverexecute_16x16)})
        '
        'RibbonGroup7
        '
        Me.RibbonGroup7.Controls.Add(Me.contextualBoutonRefreshServer)
        Me.RibbonGroup7.Controls.Add(Me.contextualBoutonCreateNewFolderServer)
        resources.ApplyResources(Me.RibbonGroup7, "RibbonGroup7")
        Me.RibbonGroup7.Name = "RibbonGroup7"
        '
        'contextualBoutonRefreshServer
        '
        resources.ApplyResources(Me.contextualBoutonRefreshServer, "contextualBoutonRefreshServer")
        Me.contextualBoutonRefreshServer.Id = "2dca102f-8f9c-4f11-9545-983444cfae89"
        Me.contextualBoutonRefreshServer.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.server_refresh_32x32)})
        Me.contextualBoutonRefreshServer.Name = "contextualBoutonRefreshServer"
        Me.contextualBoutonRefreshServer.ScreenTip.Caption = resources.GetString("contextualBoutonRefreshServer.ScreenTip.Caption")
        Me.contextualBoutonRefreshServer.ScreenTip.Text = resources.GetString("contextualBoutonRefreshServer.ScreenTip.Text")
        Me.contextualBoutonRefreshServer.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Default", Global.FTPSiteManager2.My.Resources.register.refresh_16x161), New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.refresh_16x161)})
        '
        'contextualBoutonCreateNewFolderServer
        '
        resources.ApplyResources(Me.contextualBoutonCreateNewFolderServer, "contextualBoutonCreateNewFolderServer")
        Me.contextualBoutonCreateNewFolderServer.Id = "7bdb7095-7a11-4974-a6bf-87a7c8f7ed97"
        Me.contextualBoutonCreateNewFolderServer.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.serverfolder_32x32)})
        Me.contextualBoutonCreateNewFolderServer.Name = "contextualBoutonCreateNewFolderServer"
        Me.contextualBoutonCreateNewFolderServer.ScreenTip.Caption = resources.GetString("contextualBoutonCreateNewFolderServer.ScreenTip.Caption")
        Me.contextualBoutonCreateNewFolderServer.ScreenTip.Text = resources.GetString("contextualBoutonCreateNewFolderServer.ScreenTip.Text")
        Me.contextualBoutonCreateNewFolderServer.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Default", Global.FTPSiteManager2.My.Resources.register.serverfolder_16x16), New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.serverfolder_16x16)})
        '
        'RibbonGroup6
        '
        Me.RibbonGroup6.Controls.Add(Me.AdvandcedDelete)
        Me.RibbonGroup6.Controls.Add(Me.UpdateServerFilesButton)
        resources.ApplyResources(Me.RibbonGroup6, "RibbonGroup6")
        Me.RibbonGroup6.Name = "RibbonGroup6"
        '
        'AdvandcedDelete
        '
        Me.AdvandcedDelete.Id = "cf163ace-916c-4b8a-a7bb-4af8ad765888"
        Me.AdvandcedDelete.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.deleteconnexion_32x321)})
        resources.ApplyResources(Me.AdvandcedDelete, "AdvandcedDelete")
        Me.AdvandcedDelete.Name = "AdvandcedDelete"
        Me.AdvandcedDelete.ScreenTip.Caption = resources.GetString("AdvandcedDelete.ScreenTip.Caption")
        Me.AdvandcedDelete.ScreenTip.Text = resources.GetString("AdvandcedDelete.ScreenTip.Text")
        '
        'UpdateServerFilesButton
        '
        Me.UpdateServerFilesButton.Id = "5fcf6da1-1da6-4a03-9176-4ef6b08b3f83"
        Me.UpdateServerFilesButton.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.updateserverfile_32x32), New Elegant.Ui.ControlImage("Default", Global.FTPSiteManager2.My.Resources.register.updateserverfile_32x32)})
        resources.ApplyResources(Me.UpdateServerFilesButton, "UpdateServerFilesButton")
        Me.UpdateServerFilesButton.Name = "UpdateServerFilesButton"
        Me.UpdateServerFilesButton.ScreenTip.Caption = resources.GetString("UpdateServerFilesButton.ScreenTip.Caption")
        Me.UpdateServerFilesButton.ScreenTip.Text = resources.GetString("UpdateServerFilesButton.ScreenTip.Text")
        '
        'RibbonTabPageOptions
        '
        Me.RibbonTabPageOptions.Controls.Add(Me.RibbonGroup14)
        resources.ApplyResources(Me.RibbonTabPageOptions, "RibbonTabPageOptions")
        Me.RibbonTabPageOptions.KeyTip = Nothing
        Me.RibbonTabPageOptions.Name = "RibbonTabPageOptions"
        '
        'RibbonGroup14
        '
        Me.RibbonGroup14.Controls.Add(Me.butOptions)
        Me.RibbonGroup14.Controls.Add(Me.butHelp)
        Me.RibbonGroup14.Controls.Add(Me.butAbout)
        resources.ApplyResources(Me.RibbonGroup14, "RibbonGroup14")
        Me.RibbonGroup14.Name = "RibbonGroup14"
        '
        'butOptions
        '
        Me.butOptions.Id = "2e1ca5d3-3bc2-45e8-9c63-0c8db71823c7"
        Me.butOptions.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.options_32x32)})
        resources.ApplyResources(Me.butOptions, "butOptions")
        Me.butOptions.Name = "butOptions"
        Me.butOptions.ScreenTip.Caption = resources.GetString("butOptions.ScreenTip.Caption")
        Me.butOptions.ScreenTip.Text = resources.GetString("butOptions.ScreenTip.Text")
        '
        'butHelp
        '
        Me.butHelp.Id = "945e47b0-153c-45c5-9bc8-e5d756f81180"
        Me.butHelp.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.help_32x32)})
        resources.ApplyResources(Me.butHelp, "butHelp")
        Me.butHelp.Name = "butHelp"
        Me.butHelp.ScreenTip.Caption = resources.GetString("butHelp.ScreenTip.Caption")
        Me.butHelp.ScreenTip.Text = resources.GetString("butHelp.ScreenTip.Text")
        '
        'butAbout
        '
        Me.butAbout.Id = "4f2759f0-7ff4-4908-9d18-043809f864fb"
        Me.butAbout.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", Global.FTPSiteManager2.My.Resources.register.about_32x32)})
        resources.ApplyResources(Me.butAbout, "butAbout")
        Me.butAbout.Name = "butAbout"
        Me.butAbout.ScreenTip.Caption = resources.GetString("butAbout.ScreenTip.Caption")
        Me.butAbout.ScreenTip.Text = resources.GetString("butAbout.ScreenTip.Text")
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'mnuLocalFiles
        '
        Me.mnuLocalFiles.Name = "mnuLocalFiles"
        resources.ApplyResources(Me.mnuLocalFiles, "mnuLocalFiles")
        '
        'mnuServerFiles
        '
        Me.mnuServerFiles.Name = "mnuServerFiles"
        resources.ApplyResources(Me.mnuServerFiles, "mnuServerFiles")
        '
        'RibbonGroup10
        '
        resources.ApplyResources(Me.RibbonGroup10, "RibbonGroup10")
        Me.RibbonGroup10.Name = "RibbonGroup10"
        '
        'RibbonGroup5
        '
        resources.ApplyResources(Me.RibbonGroup5, "RibbonGroup5")
        Me.RibbonGroup5.Name = "RibbonGroup5"
        '
        'RibbonTabPageLocal
        '
        Me.RibbonTabPageLocal.Controls.Add(Me.RibbonGroup5)
        Me.RibbonTabPageLocal.Controls.Add(Me.RibbonGroup10)
        resources.ApplyResources(Me.RibbonTabPageLocal, "RibbonTabPageLocal")
        Me.RibbonTabPageLocal.KeyTip = "1"
        Me.RibbonTabPageLocal.Name = "RibbonTabPageLocal"
        '
        'RibbonTabPageLocalServer
        '
        resources.ApplyResources(Me.RibbonTabPageLocalServer, "RibbonTabPageLocalServer")
        Me.RibbonTabPageLocalServer.KeyTip = "2"
        Me.RibbonTabPageLocalServer.Name = "RibbonTabPageLocalServer"
        '
        'RibbonGroup9
        '
        resources.ApplyResources(Me.RibbonGroup9, "RibbonGroup9")
        Me.RibbonGroup9.Name = "RibbonGroup9"
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.SplitContainer1)
        resources.ApplyResources(Me.Panel10, "Panel10")
        Me.Panel10.Name = "Panel10"
        '
        'BackstageViewSeparator3
        '
        Me.BackstageViewSeparator3.Id = "dd231e6f-48e0-4072-bfe1-5352ecf9ac55"
        resources.ApplyResources(Me.BackstageViewSeparator3, "BackstageViewSeparator3")
        Me.BackstageViewSeparator3.Name = "BackstageViewSeparator3"
        '
        'BackstageViewSeparator4
        '
        Me.BackstageViewSeparator4.Id = "d0839c22-12aa-469e-8862-69be8f4548a5"
        resources.ApplyResources(Me.BackstageViewSeparator4, "BackstageViewSeparator4")
        Me.BackstageViewSeparator4.Name = "BackstageViewSeparator4"
        '
        'UcExplorerBrowser1
        '
        Me.UcExplorerBrowser1.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.UcExplorerBrowser1, "UcExplorerBrowser1")
        Me.UcExplorerBrowser1.Name = "UcExplorerBrowser1"
        '
        'LmSystemCombo1
        '
        Me.LmSystemCombo1.CurrentDir = "<DESKTOP>"
        resources.ApplyResources(Me.LmSystemCombo1, "LmSystemCombo1")
        Me.LmSystemCombo1.Name = "LmSystemCombo1"
        '
        'butDownloadXP
        '
        Me.butDownloadXP.ImageIndex = 1
        Me.butDownloadXP.ImageList = Me.imgToolbars
        resources.ApplyResources(Me.butDownloadXP, "butDownloadXP")
        Me.butDownloadXP.islarge = False
        Me.butDownloadXP.Name = "butDownloadXP"
        Me.butDownloadXP.TabStop = False
        '
        'butUploadXP
        '
        Me.butUploadXP.ImageIndex = 0
        Me.butUploadXP.ImageList = Me.imgToolbars
        resources.ApplyResources(Me.butUploadXP, "butUploadXP")
        Me.butUploadXP.islarge = False
        Me.butUploadXP.Name = "butUploadXP"
        Me.butUploadXP.TabStop = False
        '
        'FormMain
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.BackstageView1)
        Me.Controls.Add(Me.Panel10)
        Me.Controls.Add(Me.RibbonGroup9)
        Me.Controls.Add(Me.RibbonFile)
        Me.KeyPreview = True
        Me.Name = "FormMain"
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.StatusBar1.ResumeLayout(False)
        Me.StatusBar1.PerformLayout()
        Me.StatusBarNotificationsArea1.ResumeLayout(False)
        Me.StatusBarNotificationsArea1.PerformLayout()
        Me.StatusBarPane2.ResumeLayout(False)
        Me.StatusBarPane2.PerformLayout()
        Me.StatusBarControlsArea1.ResumeLayout(False)
        Me.StatusBarControlsArea1.PerformLayout()
        Me.StatusBarPane1.ResumeLayout(False)
        Me.StatusBarPane1.PerformLayout()
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.panelBtnsActionsXP.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.StatusBar2.ResumeLayout(False)
        Me.StatusBar2.PerformLayout()
        Me.StatusBarNotificationsArea2.ResumeLayout(False)
        Me.StatusBarNotificationsArea2.PerformLayout()
        Me.StatusBarPane4.ResumeLayout(False)
        Me.StatusBarPane4.PerformLayout()
        Me.StatusBarControlsArea2.ResumeLayout(False)
        Me.StatusBarControlsArea2.PerformLayout()
        Me.StatusBarPane3.ResumeLayout(False)
        Me.StatusBarPane3.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        CType(Me.RibbonTabConnection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RibbonTabConnection.ResumeLayout(False)
        Me.RibbonTabConnection.PerformLayout()
        CType(Me.RibbonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RibbonGroup1.ResumeLayout(False)
        Me.RibbonGroup1.PerformLayout()
        CType(Me.RibbonGroup12, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RibbonGroup12.ResumeLayout(False)
        Me.RibbonGroup12.PerformLayout()
        CType(Me.ApplicationMenu1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RibbonFile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BackstageView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BackstageViewPage1.ResumeLayout(False)
        CType(Me.ribTabControlOpen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        CType(Me.RibbonTabTools, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RibbonTabTools.ResumeLayout(False)
        Me.RibbonTabTools.PerformLayout()
        CType(Me.RibbonGroup13, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RibbonGroup13.ResumeLayout(False)
        Me.RibbonGroup13.PerformLayout()
        CType(Me.RibbonGroup8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RibbonGroup8.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.RibbonTabPage1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RibbonTabPage1.ResumeLayout(False)
        Me.RibbonTabPage1.PerformLayout()
        CType(Me.RibbonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RibbonGroup2.ResumeLayout(False)
        Me.RibbonGroup2.PerformLayout()
        CType(Me.RibbonGroup4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RibbonGroup4.ResumeLayout(False)
        Me.RibbonGroup4.PerformLayout()
        CType(Me.RibbonGroup11, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RibbonGroup11.ResumeLayout(False)
        Me.RibbonGroup11.PerformLayout()
        CType(Me.RibbonTabPage2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RibbonTabPage2.ResumeLayout(False)
        Me.RibbonTabPage2.PerformLayout()
        CType(Me.RibbonGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RibbonGroup3.ResumeLayout(False)
        Me.RibbonGroup3.PerformLayout()
        CType(Me.RibbonGroup7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RibbonGroup7.ResumeLayout(False)
        Me.RibbonGroup7.PerformLayout()
        CType(Me.RibbonGroup6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RibbonGroup6.ResumeLayout(False)
        Me.RibbonGroup6.PerformLayout()
        CType(Me.RibbonTabPageOptions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RibbonTabPageOptions.ResumeLayout(False)
        Me.RibbonTabPageOptions.PerformLayout()
        CType(Me.RibbonGroup14, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RibbonGroup14.ResumeLayout(False)
        Me.RibbonGroup14.PerformLayout()
        CType(Me.RibbonGroup10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RibbonGroup5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RibbonTabPageLocal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RibbonTabPageLocal.ResumeLayout(False)
        Me.RibbonTabPageLocal.PerformLayout()
        CType(Me.RibbonTabPageLocalServer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RibbonGroup9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel10.ResumeLayout(False)
        CType(Me.butDownloadXP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.butUploadXP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
