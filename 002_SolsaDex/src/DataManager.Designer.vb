<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataManager
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataManager))
        Dim FindInfoClass1 As SolsaDex.DataGrid.FindInfoClass = New SolsaDex.DataGrid.FindInfoClass()
        Me.MainRibbon = New DevComponents.DotNetBar.RibbonControl()
        Me.RibbonPanel1 = New DevComponents.DotNetBar.RibbonPanel()
        Me.rbrData = New DevComponents.DotNetBar.RibbonBar()
        Me.biRefreshData2 = New DevComponents.DotNetBar.ButtonItem()
        Me.biLoadFrom = New DevComponents.DotNetBar.ButtonItem()
        Me.biAddData_Common = New DevComponents.DotNetBar.ButtonItem()
        Me.rbrSheets = New DevComponents.DotNetBar.RibbonBar()
        Me.biNewSheet = New DevComponents.DotNetBar.ButtonItem()
        Me.biCopySheet = New DevComponents.DotNetBar.ButtonItem()
        Me.biRemoveSheet = New DevComponents.DotNetBar.ButtonItem()
        Me.biSheetSettings = New DevComponents.DotNetBar.ButtonItem()
        Me.biRefreshData = New DevComponents.DotNetBar.ButtonItem()
        Me.biGenerateSQL = New DevComponents.DotNetBar.ButtonItem()
        Me.biExportSheet = New DevComponents.DotNetBar.ButtonItem()
        Me.rbrProject = New DevComponents.DotNetBar.RibbonBar()
        Me.biOpenProject = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonPanel2 = New DevComponents.DotNetBar.RibbonPanel()
        Me.rbrReplace = New DevComponents.DotNetBar.RibbonBar()
        Me.ItemContainer2 = New DevComponents.DotNetBar.ItemContainer()
        Me.txtReplace = New DevComponents.DotNetBar.TextBoxItem()
        Me.biReplace = New DevComponents.DotNetBar.ButtonItem()
        Me.biReplaceAll = New DevComponents.DotNetBar.ButtonItem()
        Me.rbrSearch = New DevComponents.DotNetBar.RibbonBar()
        Me.ItemContainer1 = New DevComponents.DotNetBar.ItemContainer()
        Me.txtSearch = New DevComponents.DotNetBar.TextBoxItem()
        Me.cboColumnName = New DevComponents.DotNetBar.ComboBoxItem()
        Me.biFind = New DevComponents.DotNetBar.ButtonItem()
        Me.biFilter = New DevComponents.DotNetBar.ButtonItem()
        Me.ApplicationButton1 = New DevComponents.DotNetBar.ApplicationButton()
        Me.biNewProject = New DevComponents.DotNetBar.ButtonItem()
        Me.biNew_FromExcel = New DevComponents.DotNetBar.ButtonItem()
        Me.biNew_FromXML = New DevComponents.DotNetBar.ButtonItem()
        Me.biOpenProject2 = New DevComponents.DotNetBar.ButtonItem()
        Me.biSaveProject = New DevComponents.DotNetBar.ButtonItem()
        Me.biProjectExportExcel = New DevComponents.DotNetBar.ButtonItem()
        Me.biProjectExportXML = New DevComponents.DotNetBar.ButtonItem()
        Me.biAbout = New DevComponents.DotNetBar.ButtonItem()
        Me.rtiMain = New DevComponents.DotNetBar.RibbonTabItem()
        Me.rtiEdit = New DevComponents.DotNetBar.RibbonTabItem()
        Me.biClose = New DevComponents.DotNetBar.ButtonItem()
        Me.QatCustomizeItem1 = New DevComponents.DotNetBar.QatCustomizeItem()
        Me.StyleManager1 = New DevComponents.DotNetBar.StyleManager(Me.components)
        Me.tabMain = New DevComponents.DotNetBar.SuperTabControl()
        Me.tbiSheet1Panel = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.DataGrid1 = New SolsaDex.DataGrid()
        Me.tbiSheet1 = New DevComponents.DotNetBar.SuperTabItem()
        Me.biNew_Blank = New DevComponents.DotNetBar.ButtonItem()
        Me.MainRibbon.SuspendLayout()
        Me.RibbonPanel1.SuspendLayout()
        Me.RibbonPanel2.SuspendLayout()
        CType(Me.tabMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabMain.SuspendLayout()
        Me.tbiSheet1Panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainRibbon
        '
        '
        '
        '
        Me.MainRibbon.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainRibbon.CaptionVisible = True
        Me.MainRibbon.Controls.Add(Me.RibbonPanel1)
        Me.MainRibbon.Controls.Add(Me.RibbonPanel2)
        Me.MainRibbon.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainRibbon.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ApplicationButton1, Me.rtiMain, Me.rtiEdit})
        Me.MainRibbon.KeyTipsFont = New System.Drawing.Font("Tahoma", 7.0!)
        Me.MainRibbon.Location = New System.Drawing.Point(5, 1)
        Me.MainRibbon.Name = "MainRibbon"
        Me.MainRibbon.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.MainRibbon.QuickToolbarItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.biClose, Me.QatCustomizeItem1})
        Me.MainRibbon.Size = New System.Drawing.Size(790, 134)
        Me.MainRibbon.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.MainRibbon.SystemText.MaximizeRibbonText = "&Maximize the Ribbon"
        Me.MainRibbon.SystemText.MinimizeRibbonText = "Mi&nimize the Ribbon"
        Me.MainRibbon.SystemText.QatAddItemText = "&Add to Quick Access Toolbar"
        Me.MainRibbon.SystemText.QatCustomizeMenuLabel = "<b>Customize Quick Access Toolbar</b>"
        Me.MainRibbon.SystemText.QatCustomizeText = "&Customize Quick Access Toolbar..."
        Me.MainRibbon.SystemText.QatDialogAddButton = "&Add >>"
        Me.MainRibbon.SystemText.QatDialogCancelButton = "Cancel"
        Me.MainRibbon.SystemText.QatDialogCaption = "Customize Quick Access Toolbar"
        Me.MainRibbon.SystemText.QatDialogCategoriesLabel = "&Choose commands from:"
        Me.MainRibbon.SystemText.QatDialogOkButton = "OK"
        Me.MainRibbon.SystemText.QatDialogPlacementCheckbox = "&Place Quick Access Toolbar below the Ribbon"
        Me.MainRibbon.SystemText.QatDialogRemoveButton = "&Remove"
        Me.MainRibbon.SystemText.QatPlaceAboveRibbonText = "&Place Quick Access Toolbar above the Ribbon"
        Me.MainRibbon.SystemText.QatPlaceBelowRibbonText = "&Place Quick Access Toolbar below the Ribbon"
        Me.MainRibbon.SystemText.QatRemoveItemText = "&Remove from Quick Access Toolbar"
        Me.MainRibbon.TabGroupHeight = 14
        Me.MainRibbon.TabIndex = 0
        Me.MainRibbon.Text = "RibbonControl1"
        '
        'RibbonPanel1
        '
        Me.RibbonPanel1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.RibbonPanel1.Controls.Add(Me.rbrData)
        Me.RibbonPanel1.Controls.Add(Me.rbrSheets)
        Me.RibbonPanel1.Controls.Add(Me.rbrProject)
        Me.RibbonPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RibbonPanel1.Location = New System.Drawing.Point(0, 53)
        Me.RibbonPanel1.Name = "RibbonPanel1"
        Me.RibbonPanel1.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.RibbonPanel1.Size = New System.Drawing.Size(790, 78)
        '
        '
        '
        Me.RibbonPanel1.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.RibbonPanel1.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.RibbonPanel1.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonPanel1.TabIndex = 1
        '
        'rbrData
        '
        Me.rbrData.AutoOverflowEnabled = True
        '
        '
        '
        Me.rbrData.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.rbrData.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rbrData.ContainerControlProcessDialogKey = True
        Me.rbrData.Dock = System.Windows.Forms.DockStyle.Left
        Me.rbrData.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.biRefreshData2, Me.biLoadFrom, Me.biAddData_Common})
        Me.rbrData.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbrData.Location = New System.Drawing.Point(412, 0)
        Me.rbrData.Name = "rbrData"
        Me.rbrData.Size = New System.Drawing.Size(181, 75)
        Me.rbrData.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.rbrData.TabIndex = 2
        Me.rbrData.Text = "Data"
        '
        '
        '
        Me.rbrData.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.rbrData.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'biRefreshData2
        '
        Me.biRefreshData2.Image = CType(resources.GetObject("biRefreshData2.Image"), System.Drawing.Image)
        Me.biRefreshData2.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biRefreshData2.Name = "biRefreshData2"
        Me.biRefreshData2.SubItemsExpandWidth = 14
        Me.biRefreshData2.Text = "Refresh"
        '
        'biLoadFrom
        '
        Me.biLoadFrom.BeginGroup = True
        Me.biLoadFrom.Image = CType(resources.GetObject("biLoadFrom.Image"), System.Drawing.Image)
        Me.biLoadFrom.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biLoadFrom.Name = "biLoadFrom"
        Me.biLoadFrom.SubItemsExpandWidth = 14
        Me.biLoadFrom.Text = "Load"
        Me.biLoadFrom.Tooltip = "Load data into the grid from a data source other than what is specified in the se" & _
    "ttings"
        '
        'biAddData_Common
        '
        Me.biAddData_Common.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.biAddData_Common.Image = CType(resources.GetObject("biAddData_Common.Image"), System.Drawing.Image)
        Me.biAddData_Common.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biAddData_Common.Name = "biAddData_Common"
        Me.biAddData_Common.RibbonWordWrap = False
        Me.biAddData_Common.SubItemsExpandWidth = 14
        Me.biAddData_Common.Text = "Add Data"
        Me.biAddData_Common.Tooltip = "Add data from a different data source to the grid."
        '
        'rbrSheets
        '
        Me.rbrSheets.AutoOverflowEnabled = True
        '
        '
        '
        Me.rbrSheets.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.rbrSheets.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rbrSheets.ContainerControlProcessDialogKey = True
        Me.rbrSheets.Dock = System.Windows.Forms.DockStyle.Left
        Me.rbrSheets.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.biNewSheet, Me.biCopySheet, Me.biRemoveSheet, Me.biSheetSettings, Me.biRefreshData, Me.biGenerateSQL, Me.biExportSheet})
        Me.rbrSheets.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbrSheets.Location = New System.Drawing.Point(70, 0)
        Me.rbrSheets.Name = "rbrSheets"
        Me.rbrSheets.Size = New System.Drawing.Size(342, 75)
        Me.rbrSheets.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.rbrSheets.TabIndex = 1
        Me.rbrSheets.Text = "Data Sheets"
        '
        '
        '
        Me.rbrSheets.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.rbrSheets.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'biNewSheet
        '
        Me.biNewSheet.Image = CType(resources.GetObject("biNewSheet.Image"), System.Drawing.Image)
        Me.biNewSheet.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biNewSheet.Name = "biNewSheet"
        Me.biNewSheet.SubItemsExpandWidth = 14
        Me.biNewSheet.Text = "Add"
        Me.biNewSheet.Tooltip = "Add a new Sheet"
        '
        'biCopySheet
        '
        Me.biCopySheet.Image = CType(resources.GetObject("biCopySheet.Image"), System.Drawing.Image)
        Me.biCopySheet.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biCopySheet.Name = "biCopySheet"
        Me.biCopySheet.SubItemsExpandWidth = 14
        Me.biCopySheet.Text = "Copy"
        Me.biCopySheet.Tooltip = "Make a copy of the selected sheet"
        '
        'biRemoveSheet
        '
        Me.biRemoveSheet.Image = CType(resources.GetObject("biRemoveSheet.Image"), System.Drawing.Image)
        Me.biRemoveSheet.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biRemoveSheet.Name = "biRemoveSheet"
        Me.biRemoveSheet.SubItemsExpandWidth = 14
        Me.biRemoveSheet.Text = "Remove"
        Me.biRemoveSheet.Tooltip = "Remove the selected sheet from the project"
        '
        'biSheetSettings
        '
        Me.biSheetSettings.BeginGroup = True
        Me.biSheetSettings.Image = CType(resources.GetObject("biSheetSettings.Image"), System.Drawing.Image)
        Me.biSheetSettings.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biSheetSettings.Name = "biSheetSettings"
        Me.biSheetSettings.SubItemsExpandWidth = 14
        Me.biSheetSettings.Text = "Settings"
        '
        'biRefreshData
        '
        Me.biRefreshData.Image = CType(resources.GetObject("biRefreshData.Image"), System.Drawing.Image)
        Me.biRefreshData.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biRefreshData.Name = "biRefreshData"
        Me.biRefreshData.SubItemsExpandWidth = 14
        Me.biRefreshData.Text = "Refresh"
        Me.biRefreshData.Tooltip = "Refresh the contents of the grid from the data source specified in Sheet settings"
        '
        'biGenerateSQL
        '
        Me.biGenerateSQL.BeginGroup = True
        Me.biGenerateSQL.Image = CType(resources.GetObject("biGenerateSQL.Image"), System.Drawing.Image)
        Me.biGenerateSQL.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biGenerateSQL.Name = "biGenerateSQL"
        Me.biGenerateSQL.SubItemsExpandWidth = 14
        Me.biGenerateSQL.Text = "SQL"
        Me.biGenerateSQL.Tooltip = "Generate SQL Update / Insert statements for grid contents"
        '
        'biExportSheet
        '
        Me.biExportSheet.Image = CType(resources.GetObject("biExportSheet.Image"), System.Drawing.Image)
        Me.biExportSheet.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biExportSheet.Name = "biExportSheet"
        Me.biExportSheet.SubItemsExpandWidth = 14
        Me.biExportSheet.Text = "Export"
        Me.biExportSheet.Tooltip = "Export grid contents to Excel or formatted text file"
        '
        'rbrProject
        '
        Me.rbrProject.AutoOverflowEnabled = True
        '
        '
        '
        Me.rbrProject.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.rbrProject.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rbrProject.ContainerControlProcessDialogKey = True
        Me.rbrProject.Dock = System.Windows.Forms.DockStyle.Left
        Me.rbrProject.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.biOpenProject})
        Me.rbrProject.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbrProject.Location = New System.Drawing.Point(3, 0)
        Me.rbrProject.Name = "rbrProject"
        Me.rbrProject.Size = New System.Drawing.Size(67, 75)
        Me.rbrProject.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.rbrProject.TabIndex = 0
        Me.rbrProject.Text = "Project"
        '
        '
        '
        Me.rbrProject.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.rbrProject.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'biOpenProject
        '
        Me.biOpenProject.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.biOpenProject.Image = CType(resources.GetObject("biOpenProject.Image"), System.Drawing.Image)
        Me.biOpenProject.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biOpenProject.Name = "biOpenProject"
        Me.biOpenProject.SubItemsExpandWidth = 14
        Me.biOpenProject.Text = "Open"
        '
        'RibbonPanel2
        '
        Me.RibbonPanel2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.RibbonPanel2.Controls.Add(Me.rbrReplace)
        Me.RibbonPanel2.Controls.Add(Me.rbrSearch)
        Me.RibbonPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RibbonPanel2.Location = New System.Drawing.Point(0, 53)
        Me.RibbonPanel2.Name = "RibbonPanel2"
        Me.RibbonPanel2.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.RibbonPanel2.Size = New System.Drawing.Size(790, 78)
        '
        '
        '
        Me.RibbonPanel2.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.RibbonPanel2.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.RibbonPanel2.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonPanel2.TabIndex = 2
        Me.RibbonPanel2.Visible = False
        '
        'rbrReplace
        '
        Me.rbrReplace.AutoOverflowEnabled = True
        '
        '
        '
        Me.rbrReplace.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.rbrReplace.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rbrReplace.ContainerControlProcessDialogKey = True
        Me.rbrReplace.Dock = System.Windows.Forms.DockStyle.Left
        Me.rbrReplace.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer2, Me.biReplace, Me.biReplaceAll})
        Me.rbrReplace.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbrReplace.Location = New System.Drawing.Point(296, 0)
        Me.rbrReplace.Name = "rbrReplace"
        Me.rbrReplace.Size = New System.Drawing.Size(292, 75)
        Me.rbrReplace.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.rbrReplace.TabIndex = 1
        Me.rbrReplace.Text = "Replace"
        '
        '
        '
        Me.rbrReplace.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.rbrReplace.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemContainer2
        '
        '
        '
        '
        Me.ItemContainer2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer2.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer2.MinimumSize = New System.Drawing.Size(150, 0)
        Me.ItemContainer2.Name = "ItemContainer2"
        Me.ItemContainer2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.txtReplace})
        '
        '
        '
        Me.ItemContainer2.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer2.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'txtReplace
        '
        Me.txtReplace.Name = "txtReplace"
        Me.txtReplace.WatermarkColor = System.Drawing.SystemColors.GrayText
        Me.txtReplace.WatermarkText = "Replace with"
        '
        'biReplace
        '
        Me.biReplace.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.biReplace.Image = CType(resources.GetObject("biReplace.Image"), System.Drawing.Image)
        Me.biReplace.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biReplace.Name = "biReplace"
        Me.biReplace.RibbonWordWrap = False
        Me.biReplace.SubItemsExpandWidth = 14
        Me.biReplace.Text = "Replace"
        '
        'biReplaceAll
        '
        Me.biReplaceAll.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.biReplaceAll.Image = CType(resources.GetObject("biReplaceAll.Image"), System.Drawing.Image)
        Me.biReplaceAll.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biReplaceAll.Name = "biReplaceAll"
        Me.biReplaceAll.RibbonWordWrap = False
        Me.biReplaceAll.SubItemsExpandWidth = 14
        Me.biReplaceAll.Text = "Replace All"
        '
        'rbrSearch
        '
        Me.rbrSearch.AutoOverflowEnabled = True
        '
        '
        '
        Me.rbrSearch.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.rbrSearch.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rbrSearch.ContainerControlProcessDialogKey = True
        Me.rbrSearch.Dock = System.Windows.Forms.DockStyle.Left
        Me.rbrSearch.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer1, Me.biFind, Me.biFilter})
        Me.rbrSearch.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.rbrSearch.Location = New System.Drawing.Point(3, 0)
        Me.rbrSearch.Name = "rbrSearch"
        Me.rbrSearch.Size = New System.Drawing.Size(293, 75)
        Me.rbrSearch.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.rbrSearch.TabIndex = 0
        Me.rbrSearch.Text = "Search"
        '
        '
        '
        Me.rbrSearch.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.rbrSearch.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemContainer1
        '
        '
        '
        '
        Me.ItemContainer1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer1.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer1.MinimumSize = New System.Drawing.Size(200, 0)
        Me.ItemContainer1.Name = "ItemContainer1"
        Me.ItemContainer1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.txtSearch, Me.cboColumnName})
        '
        '
        '
        Me.ItemContainer1.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer1.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'txtSearch
        '
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.WatermarkColor = System.Drawing.SystemColors.GrayText
        '
        'cboColumnName
        '
        Me.cboColumnName.AlwaysShowCaption = True
        Me.cboColumnName.Caption = "Column"
        Me.cboColumnName.DropDownHeight = 106
        Me.cboColumnName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cboColumnName.Name = "cboColumnName"
        '
        'biFind
        '
        Me.biFind.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.biFind.Image = CType(resources.GetObject("biFind.Image"), System.Drawing.Image)
        Me.biFind.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biFind.Name = "biFind"
        Me.biFind.SubItemsExpandWidth = 14
        Me.biFind.Text = "Find"
        '
        'biFilter
        '
        Me.biFilter.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.biFilter.Image = CType(resources.GetObject("biFilter.Image"), System.Drawing.Image)
        Me.biFilter.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biFilter.Name = "biFilter"
        Me.biFilter.SubItemsExpandWidth = 14
        Me.biFilter.Text = "Filter"
        Me.biFilter.Visible = False
        '
        'ApplicationButton1
        '
        Me.ApplicationButton1.AutoExpandOnClick = True
        Me.ApplicationButton1.CanCustomize = False
        Me.ApplicationButton1.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
        Me.ApplicationButton1.Image = CType(resources.GetObject("ApplicationButton1.Image"), System.Drawing.Image)
        Me.ApplicationButton1.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.ApplicationButton1.ImagePaddingHorizontal = 0
        Me.ApplicationButton1.ImagePaddingVertical = 0
        Me.ApplicationButton1.Name = "ApplicationButton1"
        Me.ApplicationButton1.ShowSubItems = False
        Me.ApplicationButton1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.biNewProject, Me.biOpenProject2, Me.biSaveProject, Me.biProjectExportExcel, Me.biProjectExportXML, Me.biAbout})
        Me.ApplicationButton1.Text = "&File"
        '
        'biNewProject
        '
        Me.biNewProject.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.biNewProject.Image = CType(resources.GetObject("biNewProject.Image"), System.Drawing.Image)
        Me.biNewProject.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biNewProject.Name = "biNewProject"
        Me.biNewProject.SplitButton = True
        Me.biNewProject.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.biNew_Blank, Me.biNew_FromExcel, Me.biNew_FromXML})
        Me.biNewProject.SubItemsExpandWidth = 14
        Me.biNewProject.Text = "New Project"
        '
        'biNew_FromExcel
        '
        Me.biNew_FromExcel.BeginGroup = True
        Me.biNew_FromExcel.Image = CType(resources.GetObject("biNew_FromExcel.Image"), System.Drawing.Image)
        Me.biNew_FromExcel.Name = "biNew_FromExcel"
        Me.biNew_FromExcel.Text = "From Excel Workbook"
        '
        'biNew_FromXML
        '
        Me.biNew_FromXML.Image = CType(resources.GetObject("biNew_FromXML.Image"), System.Drawing.Image)
        Me.biNew_FromXML.Name = "biNew_FromXML"
        Me.biNew_FromXML.Text = "From XML File"
        '
        'biOpenProject2
        '
        Me.biOpenProject2.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.biOpenProject2.Image = CType(resources.GetObject("biOpenProject2.Image"), System.Drawing.Image)
        Me.biOpenProject2.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biOpenProject2.Name = "biOpenProject2"
        Me.biOpenProject2.SubItemsExpandWidth = 14
        Me.biOpenProject2.Text = "Open Project"
        '
        'biSaveProject
        '
        Me.biSaveProject.BeginGroup = True
        Me.biSaveProject.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.biSaveProject.Image = CType(resources.GetObject("biSaveProject.Image"), System.Drawing.Image)
        Me.biSaveProject.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biSaveProject.Name = "biSaveProject"
        Me.biSaveProject.SubItemsExpandWidth = 14
        Me.biSaveProject.Text = "Save Project"
        '
        'biProjectExportExcel
        '
        Me.biProjectExportExcel.BeginGroup = True
        Me.biProjectExportExcel.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.biProjectExportExcel.Image = CType(resources.GetObject("biProjectExportExcel.Image"), System.Drawing.Image)
        Me.biProjectExportExcel.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biProjectExportExcel.Name = "biProjectExportExcel"
        Me.biProjectExportExcel.SubItemsExpandWidth = 14
        Me.biProjectExportExcel.Text = "Export All Sheets to Excel"
        '
        'biProjectExportXML
        '
        Me.biProjectExportXML.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.biProjectExportXML.Image = CType(resources.GetObject("biProjectExportXML.Image"), System.Drawing.Image)
        Me.biProjectExportXML.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.biProjectExportXML.Name = "biProjectExportXML"
        Me.biProjectExportXML.SubItemsExpandWidth = 14
        Me.biProjectExportXML.Text = "Export All Sheets to XML"
        '
        'biAbout
        '
        Me.biAbout.BeginGroup = True
        Me.biAbout.Image = CType(resources.GetObject("biAbout.Image"), System.Drawing.Image)
        Me.biAbout.Name = "biAbout"
        Me.biAbout.Text = "About"
        '
        'rtiMain
        '
        Me.rtiMain.Checked = True
        Me.rtiMain.Name = "rtiMain"
        Me.rtiMain.Panel = Me.RibbonPanel1
        Me.rtiMain.Text = "Data Management"
        '
        'rtiEdit
        '
        Me.rtiEdit.Name = "rtiEdit"
        Me.rtiEdit.Panel = Me.RibbonPanel2
        Me.rtiEdit.Text = "Editing"
        '
        'biClose
        '
        Me.biClose.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.biClose.Image = CType(resources.GetObject("biClose.Image"), System.Drawing.Image)
        Me.biClose.Name = "biClose"
        Me.biClose.Text = "Close"
        '
        'QatCustomizeItem1
        '
        Me.QatCustomizeItem1.Name = "QatCustomizeItem1"
        Me.QatCustomizeItem1.Visible = False
        '
        'StyleManager1
        '
        Me.StyleManager1.ManagerStyle = DevComponents.DotNetBar.eStyle.Metro
        Me.StyleManager1.MetroColorParameters = New DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters(System.Drawing.Color.White, System.Drawing.Color.FromArgb(CType(CType(43, Byte), Integer), CType(CType(87, Byte), Integer), CType(CType(154, Byte), Integer)))
        '
        'tabMain
        '
        '
        '
        '
        '
        '
        '
        Me.tabMain.ControlBox.CloseBox.Name = ""
        '
        '
        '
        Me.tabMain.ControlBox.MenuBox.Name = ""
        Me.tabMain.ControlBox.Name = ""
        Me.tabMain.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.tabMain.ControlBox.MenuBox, Me.tabMain.ControlBox.CloseBox})
        Me.tabMain.Controls.Add(Me.tbiSheet1Panel)
        Me.tabMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabMain.Location = New System.Drawing.Point(5, 135)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.ReorderTabsEnabled = True
        Me.tabMain.SelectedTabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tabMain.SelectedTabIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(790, 463)
        Me.tabMain.TabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabMain.TabIndex = 0
        Me.tabMain.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.tbiSheet1})
        Me.tabMain.Text = "SuperTabControl1"
        '
        'tbiSheet1Panel
        '
        Me.tbiSheet1Panel.Controls.Add(Me.DataGrid1)
        Me.tbiSheet1Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbiSheet1Panel.Location = New System.Drawing.Point(0, 25)
        Me.tbiSheet1Panel.Name = "tbiSheet1Panel"
        Me.tbiSheet1Panel.Size = New System.Drawing.Size(790, 438)
        Me.tbiSheet1Panel.TabIndex = 1
        Me.tbiSheet1Panel.TabItem = Me.tbiSheet1
        '
        'DataGrid1
        '
        Me.DataGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        FindInfoClass1.ColumnName = ""
        FindInfoClass1.FilterApplied = False
        FindInfoClass1.ReplaceWith = ""
        FindInfoClass1.SearchText = ""
        Me.DataGrid1.FindInfo = FindInfoClass1
        Me.DataGrid1.Location = New System.Drawing.Point(0, 0)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.Size = New System.Drawing.Size(790, 438)
        Me.DataGrid1.TabIndex = 0
        '
        'tbiSheet1
        '
        Me.tbiSheet1.AttachedControl = Me.tbiSheet1Panel
        Me.tbiSheet1.GlobalItem = False
        Me.tbiSheet1.Name = "tbiSheet1"
        Me.tbiSheet1.Text = "Sheet1"
        '
        'biNew_Blank
        '
        Me.biNew_Blank.Name = "biNew_Blank"
        Me.biNew_Blank.Text = "Empty Project"
        '
        'DataManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.tabMain)
        Me.Controls.Add(Me.MainRibbon)
        Me.Name = "DataManager"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BrareNex Data Manager"
        Me.MainRibbon.ResumeLayout(False)
        Me.MainRibbon.PerformLayout()
        Me.RibbonPanel1.ResumeLayout(False)
        Me.RibbonPanel2.ResumeLayout(False)
        CType(Me.tabMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabMain.ResumeLayout(False)
        Me.tbiSheet1Panel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainRibbon As DevComponents.DotNetBar.RibbonControl
    Friend WithEvents RibbonPanel1 As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents rbrProject As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ApplicationButton1 As DevComponents.DotNetBar.ApplicationButton
    Friend WithEvents rtiMain As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents biClose As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents QatCustomizeItem1 As DevComponents.DotNetBar.QatCustomizeItem
    Friend WithEvents StyleManager1 As DevComponents.DotNetBar.StyleManager
    Friend WithEvents tabMain As DevComponents.DotNetBar.SuperTabControl
    Friend WithEvents tbiSheet1Panel As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents tbiSheet1 As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents DataGrid1 As SolsaDex.DataGrid
    Friend WithEvents biOpenProject As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents rbrSheets As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents biNewSheet As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biSheetSettings As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biGenerateSQL As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biExportSheet As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biNewProject As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biOpenProject2 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biSaveProject As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biProjectExportExcel As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents rbrData As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents biRefreshData2 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biLoadFrom As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biAddData_Common As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biRefreshData As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biRemoveSheet As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biCopySheet As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biAbout As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RibbonPanel2 As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents rbrReplace As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ItemContainer2 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents txtReplace As DevComponents.DotNetBar.TextBoxItem
    Friend WithEvents biReplace As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents rbrSearch As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ItemContainer1 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents txtSearch As DevComponents.DotNetBar.TextBoxItem
    Friend WithEvents cboColumnName As DevComponents.DotNetBar.ComboBoxItem
    Friend WithEvents biFind As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents rtiEdit As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents biReplaceAll As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biFilter As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biProjectExportXML As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biNew_FromExcel As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biNew_FromXML As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biNew_Blank As DevComponents.DotNetBar.ButtonItem

End Class
