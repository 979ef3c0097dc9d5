<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportData
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExportData))
        Me.tabMain = New DevComponents.DotNetBar.SuperTabControl()
        Me.tbiXMLPanel = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.LabelX5 = New DevComponents.DotNetBar.LabelX()
        Me.btnBrowseXML = New DevComponents.DotNetBar.ButtonX()
        Me.txtFilenameXML = New BrareNex.SharedControls.PRTextbox()
        Me.tbiXML = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel1 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.cboTextColumns = New BrareNex.SharedControls.PRCombobox()
        Me.txtText_End = New BrareNex.SharedControls.PRTextbox()
        Me.txtText_Comma = New BrareNex.SharedControls.PRTextbox()
        Me.txtText_Start = New BrareNex.SharedControls.PRTextbox()
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.btnBrowseTxt = New DevComponents.DotNetBar.ButtonX()
        Me.txtFilenameTxt = New BrareNex.SharedControls.PRTextbox()
        Me.tbiText = New DevComponents.DotNetBar.SuperTabItem()
        Me.tbiExcelPanel = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.radXlVersionOld = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.radXlVersionNew = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.btnBrowseXls = New DevComponents.DotNetBar.ButtonX()
        Me.txtFilenameXls = New BrareNex.SharedControls.PRTextbox()
        Me.tbiExcel = New DevComponents.DotNetBar.SuperTabItem()
        Me.btnOk = New BrareNex.SharedControls.DialogButton()
        Me.btnClose = New BrareNex.SharedControls.DialogButton()
        Me.btnSave = New BrareNex.SharedControls.DialogButton()
        CType(Me.tabMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabMain.SuspendLayout()
        Me.tbiXMLPanel.SuspendLayout()
        CType(Me.txtFilenameXML, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel1.SuspendLayout()
        CType(Me.cboTextColumns, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtText_End, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtText_Comma, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtText_Start, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFilenameTxt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbiExcelPanel.SuspendLayout()
        CType(Me.txtFilenameXls, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tabMain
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
        Me.tabMain.ControlBox.Visible = False
        Me.tabMain.Controls.Add(Me.tbiExcelPanel)
        Me.tabMain.Controls.Add(Me.SuperTabControlPanel1)
        Me.tabMain.Controls.Add(Me.tbiXMLPanel)
        Me.tabMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.tabMain.Location = New System.Drawing.Point(0, 0)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.ReorderTabsEnabled = False
        Me.tabMain.SelectedTabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tabMain.SelectedTabIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(484, 166)
        Me.tabMain.TabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabMain.TabIndex = 0
        Me.tabMain.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.tbiExcel, Me.tbiText, Me.tbiXML})
        Me.tabMain.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.VisualStudio2008Dock
        Me.tabMain.Text = "SuperTabControl1"
        '
        'tbiXMLPanel
        '
        Me.tbiXMLPanel.Controls.Add(Me.LabelX5)
        Me.tbiXMLPanel.Controls.Add(Me.btnBrowseXML)
        Me.tbiXMLPanel.Controls.Add(Me.txtFilenameXML)
        Me.tbiXMLPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbiXMLPanel.Location = New System.Drawing.Point(0, 46)
        Me.tbiXMLPanel.Name = "tbiXMLPanel"
        Me.tbiXMLPanel.Size = New System.Drawing.Size(484, 120)
        Me.tbiXMLPanel.TabIndex = 0
        Me.tbiXMLPanel.TabItem = Me.tbiXML
        '
        'LabelX5
        '
        Me.LabelX5.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.LabelX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX5.Location = New System.Drawing.Point(9, 6)
        Me.LabelX5.Name = "LabelX5"
        Me.LabelX5.Size = New System.Drawing.Size(73, 20)
        Me.LabelX5.TabIndex = 5
        Me.LabelX5.Text = "Filename"
        '
        'btnBrowseXML
        '
        Me.btnBrowseXML.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnBrowseXML.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowseXML.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnBrowseXML.Location = New System.Drawing.Point(459, 6)
        Me.btnBrowseXML.Name = "btnBrowseXML"
        Me.btnBrowseXML.Size = New System.Drawing.Size(20, 20)
        Me.btnBrowseXML.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.btnBrowseXML.TabIndex = 4
        Me.btnBrowseXML.Text = "..."
        '
        'txtFilenameXML
        '
        Me.txtFilenameXML.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFilenameXML.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFilenameXML.HiddenValue = Nothing
        Me.txtFilenameXML.Location = New System.Drawing.Point(88, 6)
        Me.txtFilenameXML.Name = "txtFilenameXML"
        Me.txtFilenameXML.Size = New System.Drawing.Size(365, 20)
        Me.txtFilenameXML.TabIndex = 3
        '
        'tbiXML
        '
        Me.tbiXML.AttachedControl = Me.tbiXMLPanel
        Me.tbiXML.GlobalItem = False
        Me.tbiXML.Image = CType(resources.GetObject("tbiXML.Image"), System.Drawing.Image)
        Me.tbiXML.Name = "tbiXML"
        Me.tbiXML.Text = "XML"
        '
        'SuperTabControlPanel1
        '
        Me.SuperTabControlPanel1.Controls.Add(Me.cboTextColumns)
        Me.SuperTabControlPanel1.Controls.Add(Me.txtText_End)
        Me.SuperTabControlPanel1.Controls.Add(Me.txtText_Comma)
        Me.SuperTabControlPanel1.Controls.Add(Me.txtText_Start)
        Me.SuperTabControlPanel1.Controls.Add(Me.LabelX4)
        Me.SuperTabControlPanel1.Controls.Add(Me.LabelX3)
        Me.SuperTabControlPanel1.Controls.Add(Me.btnBrowseTxt)
        Me.SuperTabControlPanel1.Controls.Add(Me.txtFilenameTxt)
        Me.SuperTabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel1.Location = New System.Drawing.Point(0, 46)
        Me.SuperTabControlPanel1.Name = "SuperTabControlPanel1"
        Me.SuperTabControlPanel1.Size = New System.Drawing.Size(484, 120)
        Me.SuperTabControlPanel1.TabIndex = 0
        Me.SuperTabControlPanel1.TabItem = Me.tbiText
        '
        'cboTextColumns
        '
        Me.cboTextColumns.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboTextColumns.Location = New System.Drawing.Point(88, 32)
        Me.cboTextColumns.Name = "cboTextColumns"
        Me.cboTextColumns.Size = New System.Drawing.Size(391, 21)
        Me.cboTextColumns.TabIndex = 2
        '
        'txtText_End
        '
        Me.txtText_End.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtText_End.HiddenValue = Nothing
        Me.txtText_End.Location = New System.Drawing.Point(186, 59)
        Me.txtText_End.Name = "txtText_End"
        Me.txtText_End.Size = New System.Drawing.Size(43, 20)
        Me.txtText_End.TabIndex = 5
        '
        'txtText_Comma
        '
        Me.txtText_Comma.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtText_Comma.HiddenValue = Nothing
        Me.txtText_Comma.Location = New System.Drawing.Point(137, 59)
        Me.txtText_Comma.Name = "txtText_Comma"
        Me.txtText_Comma.Size = New System.Drawing.Size(43, 20)
        Me.txtText_Comma.TabIndex = 4
        '
        'txtText_Start
        '
        Me.txtText_Start.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtText_Start.HiddenValue = Nothing
        Me.txtText_Start.Location = New System.Drawing.Point(88, 59)
        Me.txtText_Start.Name = "txtText_Start"
        Me.txtText_Start.Size = New System.Drawing.Size(43, 20)
        Me.txtText_Start.TabIndex = 3
        '
        'LabelX4
        '
        Me.LabelX4.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.LabelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX4.Location = New System.Drawing.Point(9, 32)
        Me.LabelX4.Name = "LabelX4"
        Me.LabelX4.Size = New System.Drawing.Size(73, 47)
        Me.LabelX4.TabIndex = 5
        Me.LabelX4.Text = "Column<br />Dividers"
        '
        'LabelX3
        '
        Me.LabelX3.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX3.Location = New System.Drawing.Point(9, 6)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(73, 20)
        Me.LabelX3.TabIndex = 5
        Me.LabelX3.Text = "Filename"
        '
        'btnBrowseTxt
        '
        Me.btnBrowseTxt.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnBrowseTxt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowseTxt.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnBrowseTxt.Location = New System.Drawing.Point(459, 6)
        Me.btnBrowseTxt.Name = "btnBrowseTxt"
        Me.btnBrowseTxt.Size = New System.Drawing.Size(20, 20)
        Me.btnBrowseTxt.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.btnBrowseTxt.TabIndex = 1
        Me.btnBrowseTxt.Text = "..."
        '
        'txtFilenameTxt
        '
        Me.txtFilenameTxt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFilenameTxt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFilenameTxt.HiddenValue = Nothing
        Me.txtFilenameTxt.Location = New System.Drawing.Point(88, 6)
        Me.txtFilenameTxt.Name = "txtFilenameTxt"
        Me.txtFilenameTxt.Size = New System.Drawing.Size(365, 20)
        Me.txtFilenameTxt.TabIndex = 0
        '
        'tbiText
        '
        Me.tbiText.AttachedControl = Me.SuperTabControlPanel1
        Me.tbiText.GlobalItem = False
        Me.tbiText.Image = CType(resources.GetObject("tbiText.Image"), System.Drawing.Image)
        Me.tbiText.Name = "tbiText"
        Me.tbiText.Text = "Text / CSV"
        '
        'tbiExcelPanel
        '
        Me.tbiExcelPanel.Controls.Add(Me.radXlVersionOld)
        Me.tbiExcelPanel.Controls.Add(Me.radXlVersionNew)
        Me.tbiExcelPanel.Controls.Add(Me.LabelX2)
        Me.tbiExcelPanel.Controls.Add(Me.LabelX1)
        Me.tbiExcelPanel.Controls.Add(Me.btnBrowseXls)
        Me.tbiExcelPanel.Controls.Add(Me.txtFilenameXls)
        Me.tbiExcelPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbiExcelPanel.Location = New System.Drawing.Point(0, 46)
        Me.tbiExcelPanel.Name = "tbiExcelPanel"
        Me.tbiExcelPanel.Size = New System.Drawing.Size(484, 120)
        Me.tbiExcelPanel.TabIndex = 1
        Me.tbiExcelPanel.TabItem = Me.tbiExcel
        '
        'radXlVersionOld
        '
        Me.radXlVersionOld.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.radXlVersionOld.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.radXlVersionOld.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.radXlVersionOld.Location = New System.Drawing.Point(155, 32)
        Me.radXlVersionOld.Name = "radXlVersionOld"
        Me.radXlVersionOld.Size = New System.Drawing.Size(74, 19)
        Me.radXlVersionOld.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.radXlVersionOld.TabIndex = 3
        Me.radXlVersionOld.Text = "97-2003"
        '
        'radXlVersionNew
        '
        Me.radXlVersionNew.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.radXlVersionNew.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.radXlVersionNew.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.radXlVersionNew.Checked = True
        Me.radXlVersionNew.CheckState = System.Windows.Forms.CheckState.Checked
        Me.radXlVersionNew.CheckValue = "Y"
        Me.radXlVersionNew.Location = New System.Drawing.Point(88, 32)
        Me.radXlVersionNew.Name = "radXlVersionNew"
        Me.radXlVersionNew.Size = New System.Drawing.Size(61, 19)
        Me.radXlVersionNew.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.radXlVersionNew.TabIndex = 2
        Me.radXlVersionNew.Text = "2010"
        '
        'LabelX2
        '
        Me.LabelX2.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Location = New System.Drawing.Point(9, 32)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(73, 19)
        Me.LabelX2.TabIndex = 2
        Me.LabelX2.Text = "File Version"
        '
        'LabelX1
        '
        Me.LabelX1.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Location = New System.Drawing.Point(9, 6)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(73, 20)
        Me.LabelX1.TabIndex = 2
        Me.LabelX1.Text = "Filename"
        '
        'btnBrowseXls
        '
        Me.btnBrowseXls.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnBrowseXls.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowseXls.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnBrowseXls.Location = New System.Drawing.Point(459, 6)
        Me.btnBrowseXls.Name = "btnBrowseXls"
        Me.btnBrowseXls.Size = New System.Drawing.Size(20, 20)
        Me.btnBrowseXls.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.btnBrowseXls.TabIndex = 1
        Me.btnBrowseXls.Text = "..."
        '
        'txtFilenameXls
        '
        Me.txtFilenameXls.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFilenameXls.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFilenameXls.HiddenValue = Nothing
        Me.txtFilenameXls.Location = New System.Drawing.Point(88, 6)
        Me.txtFilenameXls.Name = "txtFilenameXls"
        Me.txtFilenameXls.Size = New System.Drawing.Size(365, 20)
        Me.txtFilenameXls.TabIndex = 0
        '
        'tbiExcel
        '
        Me.tbiExcel.AttachedControl = Me.tbiExcelPanel
        Me.tbiExcel.GlobalItem = False
        Me.tbiExcel.Image = CType(resources.GetObject("tbiExcel.Image"), System.Drawing.Image)
        Me.tbiExcel.Name = "tbiExcel"
        Me.tbiExcel.Text = "Excel"
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Save
        Me.btnOk.Location = New System.Drawing.Point(382, 172)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(90, 28)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = ""
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClose.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Close
        Me.btnClose.Location = New System.Drawing.Point(12, 172)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 28)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = ""
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Apply
        Me.btnSave.Location = New System.Drawing.Point(286, 172)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(90, 28)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = ""
        '
        'ExportData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 212)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.tabMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "ExportData"
        Me.Text = "Export Worksheet To"
        CType(Me.tabMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabMain.ResumeLayout(False)
        Me.tbiXMLPanel.ResumeLayout(False)
        CType(Me.txtFilenameXML, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel1.ResumeLayout(False)
        CType(Me.cboTextColumns, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtText_End, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtText_Comma, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtText_Start, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFilenameTxt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbiExcelPanel.ResumeLayout(False)
        CType(Me.txtFilenameXls, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabMain As DevComponents.DotNetBar.SuperTabControl
    Friend WithEvents SuperTabControlPanel1 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents btnBrowseTxt As DevComponents.DotNetBar.ButtonX
    Friend WithEvents txtFilenameTxt As BrareNex.SharedControls.PRTextbox
    Friend WithEvents tbiText As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents tbiExcelPanel As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents radXlVersionOld As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents radXlVersionNew As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents btnBrowseXls As DevComponents.DotNetBar.ButtonX
    Friend WithEvents txtFilenameXls As BrareNex.SharedControls.PRTextbox
    Friend WithEvents tbiExcel As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents btnOk As BrareNex.SharedControls.DialogButton
    Friend WithEvents btnClose As BrareNex.SharedControls.DialogButton
    Friend WithEvents btnSave As BrareNex.SharedControls.DialogButton
    Friend WithEvents cboTextColumns As BrareNex.SharedControls.PRCombobox
    Friend WithEvents txtText_End As BrareNex.SharedControls.PRTextbox
    Friend WithEvents txtText_Comma As BrareNex.SharedControls.PRTextbox
    Friend WithEvents txtText_Start As BrareNex.SharedControls.PRTextbox
    Friend WithEvents LabelX4 As DevComponents.DotNetBar.LabelX
    Friend WithEvents tbiXMLPanel As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents LabelX5 As DevComponents.DotNetBar.LabelX
    Friend WithEvents btnBrowseXML As DevComponents.DotNetBar.ButtonX
    Friend WithEvents txtFilenameXML As BrareNex.SharedControls.PRTextbox
    Friend WithEvents tbiXML As DevComponents.DotNetBar.SuperTabItem
End Class
