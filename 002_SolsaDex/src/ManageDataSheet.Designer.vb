<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ManageDataSheet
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ManageDataSheet))
        Me.txtSheetName = New BrareNex.SharedControls.PRTextbox
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX
        Me.grdMappings = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.btnLoadTargetColumns = New DevComponents.DotNetBar.ButtonX
        Me.btnOk = New BrareNex.SharedControls.DialogButton
        Me.btnCancel = New BrareNex.SharedControls.DialogButton
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX
        Me.chkReloadData = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.chkMerge = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.txtNullDisplayText = New BrareNex.SharedControls.PRTextbox
        Me.LabelX5 = New DevComponents.DotNetBar.LabelX
        Me.txtSqlTableName = New BrareNex.SharedControls.PRTextbox
        Me.LabelX6 = New DevComponents.DotNetBar.LabelX
        Me.txtPrimaryKeyColumn = New BrareNex.SharedControls.PRTextbox
        Me.LabelX7 = New DevComponents.DotNetBar.LabelX
        Me.chkPkInserts = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.btnClearMappings = New DevComponents.DotNetBar.ButtonX
        Me.DbConnectionControl1 = New BrareNex.SharedControls.dbConnectionControl
        CType(Me.txtSheetName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNullDisplayText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSqlTableName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPrimaryKeyColumn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtSheetName
        '
        Me.txtSheetName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSheetName.HiddenValue = Nothing
        Me.txtSheetName.Location = New System.Drawing.Point(127, 12)
        Me.txtSheetName.Name = "txtSheetName"
        Me.txtSheetName.Size = New System.Drawing.Size(122, 20)
        Me.txtSheetName.TabIndex = 0
        '
        'LabelX1
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Location = New System.Drawing.Point(13, 12)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(108, 20)
        Me.LabelX1.TabIndex = 1
        Me.LabelX1.Text = "Sheet Name"
        '
        'grdMappings
        '
        Me.grdMappings.AllowDelete = True
        Me.grdMappings.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Rows
        Me.grdMappings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdMappings.AutoClipboard = True
        Me.grdMappings.ColumnInfo = resources.GetString("grdMappings.ColumnInfo")
        Me.grdMappings.Location = New System.Drawing.Point(127, 200)
        Me.grdMappings.Name = "grdMappings"
        Me.grdMappings.Rows.Count = 5
        Me.grdMappings.Rows.DefaultSize = 19
        Me.grdMappings.Size = New System.Drawing.Size(626, 219)
        Me.grdMappings.TabIndex = 7
        Me.grdMappings.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'btnLoadTargetColumns
        '
        Me.btnLoadTargetColumns.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnLoadTargetColumns.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnLoadTargetColumns.Location = New System.Drawing.Point(13, 226)
        Me.btnLoadTargetColumns.Name = "btnLoadTargetColumns"
        Me.btnLoadTargetColumns.Size = New System.Drawing.Size(108, 28)
        Me.btnLoadTargetColumns.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnLoadTargetColumns.TabIndex = 8
        Me.btnLoadTargetColumns.Text = "Load Target Columns"
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.buttonOk
        Me.btnOk.Location = New System.Drawing.Point(663, 425)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(90, 28)
        Me.btnOk.TabIndex = 10
        Me.btnOk.Text = ""
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.buttonCancel
        Me.btnCancel.Location = New System.Drawing.Point(12, 425)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 28)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = ""
        '
        'LabelX4
        '
        Me.LabelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX4.Location = New System.Drawing.Point(13, 200)
        Me.LabelX4.Name = "LabelX4"
        Me.LabelX4.Size = New System.Drawing.Size(108, 20)
        Me.LabelX4.TabIndex = 1
        Me.LabelX4.Text = "Column Mappings"
        '
        'chkReloadData
        '
        Me.chkReloadData.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkReloadData.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkReloadData.Location = New System.Drawing.Point(127, 425)
        Me.chkReloadData.Name = "chkReloadData"
        Me.chkReloadData.Size = New System.Drawing.Size(203, 28)
        Me.chkReloadData.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkReloadData.TabIndex = 9
        Me.chkReloadData.Text = "Reload Data from Source Now"
        '
        'chkMerge
        '
        Me.chkMerge.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMerge.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkMerge.Location = New System.Drawing.Point(696, 64)
        Me.chkMerge.Name = "chkMerge"
        Me.chkMerge.Size = New System.Drawing.Size(57, 73)
        Me.chkMerge.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkMerge.TabIndex = 4
        Me.chkMerge.Text = "Merge"
        '
        'txtNullDisplayText
        '
        Me.txtNullDisplayText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNullDisplayText.HiddenValue = Nothing
        Me.txtNullDisplayText.Location = New System.Drawing.Point(422, 12)
        Me.txtNullDisplayText.Name = "txtNullDisplayText"
        Me.txtNullDisplayText.Size = New System.Drawing.Size(74, 20)
        Me.txtNullDisplayText.TabIndex = 12
        Me.txtNullDisplayText.Text = "<null>"
        '
        'LabelX5
        '
        Me.LabelX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX5.Location = New System.Drawing.Point(308, 12)
        Me.LabelX5.Name = "LabelX5"
        Me.LabelX5.Size = New System.Drawing.Size(108, 20)
        Me.LabelX5.TabIndex = 1
        Me.LabelX5.Text = "Null Display Text"
        '
        'txtSqlTableName
        '
        Me.txtSqlTableName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSqlTableName.HiddenValue = Nothing
        Me.txtSqlTableName.Location = New System.Drawing.Point(127, 174)
        Me.txtSqlTableName.Name = "txtSqlTableName"
        Me.txtSqlTableName.Size = New System.Drawing.Size(122, 20)
        Me.txtSqlTableName.TabIndex = 4
        '
        'LabelX6
        '
        Me.LabelX6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX6.Location = New System.Drawing.Point(13, 174)
        Me.LabelX6.Name = "LabelX6"
        Me.LabelX6.Size = New System.Drawing.Size(108, 20)
        Me.LabelX6.TabIndex = 1
        Me.LabelX6.Text = "SQL Table Name"
        '
        'txtPrimaryKeyColumn
        '
        Me.txtPrimaryKeyColumn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPrimaryKeyColumn.HiddenValue = Nothing
        Me.txtPrimaryKeyColumn.Location = New System.Drawing.Point(422, 174)
        Me.txtPrimaryKeyColumn.Name = "txtPrimaryKeyColumn"
        Me.txtPrimaryKeyColumn.Size = New System.Drawing.Size(122, 20)
        Me.txtPrimaryKeyColumn.TabIndex = 5
        '
        'LabelX7
        '
        Me.LabelX7.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX7.Location = New System.Drawing.Point(308, 174)
        Me.LabelX7.Name = "LabelX7"
        Me.LabelX7.Size = New System.Drawing.Size(108, 20)
        Me.LabelX7.TabIndex = 1
        Me.LabelX7.Text = "Primary Key Column"
        '
        'chkPkInserts
        '
        Me.chkPkInserts.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkPkInserts.Location = New System.Drawing.Point(550, 174)
        Me.chkPkInserts.Name = "chkPkInserts"
        Me.chkPkInserts.Size = New System.Drawing.Size(57, 20)
        Me.chkPkInserts.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkPkInserts.TabIndex = 6
        Me.chkPkInserts.Text = "Inserts"
        '
        'btnClearMappings
        '
        Me.btnClearMappings.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnClearMappings.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnClearMappings.Location = New System.Drawing.Point(13, 260)
        Me.btnClearMappings.Name = "btnClearMappings"
        Me.btnClearMappings.Size = New System.Drawing.Size(108, 28)
        Me.btnClearMappings.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnClearMappings.TabIndex = 8
        Me.btnClearMappings.Text = "Clear Mappings"
        '
        'DbConnectionControl1
        '
        Me.DbConnectionControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DbConnectionControl1.BackColor = System.Drawing.Color.Transparent
        Me.DbConnectionControl1.Connection = CType(resources.GetObject("DbConnectionControl1.Connection"), BrareNex.Libraries.dbConnection)
        Me.DbConnectionControl1.ConnectionString = ""
        Me.DbConnectionControl1.ControlLeft = 114
        Me.DbConnectionControl1.DataSourceType = BrareNex.Libraries.DataSourceTypeEnum.Sql
        Me.DbConnectionControl1.Location = New System.Drawing.Point(13, 38)
        Me.DbConnectionControl1.MinimumSize = New System.Drawing.Size(440, 78)
        Me.DbConnectionControl1.Name = "DbConnectionControl1"
        Me.DbConnectionControl1.RecordSource = ""
        Me.DbConnectionControl1.Size = New System.Drawing.Size(661, 130)
        Me.DbConnectionControl1.TabIndex = 1
        '
        'ManageDataSheet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(762, 465)
        Me.Controls.Add(Me.DbConnectionControl1)
        Me.Controls.Add(Me.chkPkInserts)
        Me.Controls.Add(Me.chkMerge)
        Me.Controls.Add(Me.chkReloadData)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.grdMappings)
        Me.Controls.Add(Me.btnClearMappings)
        Me.Controls.Add(Me.btnLoadTargetColumns)
        Me.Controls.Add(Me.LabelX4)
        Me.Controls.Add(Me.LabelX7)
        Me.Controls.Add(Me.LabelX6)
        Me.Controls.Add(Me.LabelX5)
        Me.Controls.Add(Me.LabelX1)
        Me.Controls.Add(Me.txtPrimaryKeyColumn)
        Me.Controls.Add(Me.txtSqlTableName)
        Me.Controls.Add(Me.txtNullDisplayText)
        Me.Controls.Add(Me.txtSheetName)
        Me.Name = "ManageDataSheet"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Manage Data Sheet"
        CType(Me.txtSheetName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdMappings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNullDisplayText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSqlTableName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPrimaryKeyColumn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtSheetName As BrareNex.SharedControls.PRTextbox
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents grdMappings As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnLoadTargetColumns As DevComponents.DotNetBar.ButtonX
    Friend WithEvents LabelX4 As DevComponents.DotNetBar.LabelX
    Friend WithEvents btnOk As BrareNex.SharedControls.DialogButton
    Friend WithEvents btnCancel As BrareNex.SharedControls.DialogButton
    Friend WithEvents chkReloadData As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkMerge As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents txtNullDisplayText As BrareNex.SharedControls.PRTextbox
    Friend WithEvents LabelX5 As DevComponents.DotNetBar.LabelX
    Friend WithEvents txtSqlTableName As BrareNex.SharedControls.PRTextbox
    Friend WithEvents LabelX6 As DevComponents.DotNetBar.LabelX
    Friend WithEvents txtPrimaryKeyColumn As BrareNex.SharedControls.PRTextbox
    Friend WithEvents LabelX7 As DevComponents.DotNetBar.LabelX
    Friend WithEvents chkPkInserts As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents btnClearMappings As DevComponents.DotNetBar.ButtonX
    Friend WithEvents DbConnectionControl1 As BrareNex.SharedControls.dbConnectionControl
End Class
