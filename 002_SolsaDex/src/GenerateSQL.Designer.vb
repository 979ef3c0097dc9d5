<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GenerateSQL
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
Dim config1 As Syncfusion.Windows.Forms.Edit.Implementation.Config.Config = New Syncfusion.Windows.Forms.Edit.Implementation.Config.Config()
Me.KryptonHeaderGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
Me.btnClose = New BrareNex.SharedControls.DialogButton()
Me.btnSaveSQL = New BrareNex.SharedControls.DialogButton()
Me.btnDisplaySQL = New BrareNex.SharedControls.DialogButton()
Me.chkInsertPK = New DevComponents.DotNetBar.Controls.CheckBoxX()
Me.txtPrimaryColumn = New BrareNex.SharedControls.PRTextbox()
Me.txtTablename = New BrareNex.SharedControls.PRTextbox()
Me.radUpdate = New DevComponents.DotNetBar.Controls.CheckBoxX()
Me.radInsert = New DevComponents.DotNetBar.Controls.CheckBoxX()
Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
Me.txtSQL = New Syncfusion.Windows.Forms.Edit.EditControl()
Me.chkSelectionOnly = New DevComponents.DotNetBar.Controls.CheckBoxX()
CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.KryptonHeaderGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
Me.KryptonHeaderGroup1.Panel.SuspendLayout()
Me.KryptonHeaderGroup1.SuspendLayout()
CType(Me.txtPrimaryColumn, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.txtTablename, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.txtSQL, System.ComponentModel.ISupportInitialize).BeginInit()
Me.SuspendLayout()
'
'KryptonHeaderGroup1
'
Me.KryptonHeaderGroup1.Dock = System.Windows.Forms.DockStyle.Top
Me.KryptonHeaderGroup1.HeaderStylePrimary = ComponentFactory.Krypton.Toolkit.HeaderStyle.DockInactive
Me.KryptonHeaderGroup1.HeaderVisibleSecondary = False
Me.KryptonHeaderGroup1.Location = New System.Drawing.Point(0, 0)
Me.KryptonHeaderGroup1.Name = "KryptonHeaderGroup1"
'
'KryptonHeaderGroup1.Panel
'
Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.chkSelectionOnly)
Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.btnClose)
Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.btnSaveSQL)
Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.btnDisplaySQL)
Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.chkInsertPK)
Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.txtPrimaryColumn)
Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.txtTablename)
Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.radUpdate)
Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.radInsert)
Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.LabelX2)
Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.LabelX1)
Me.KryptonHeaderGroup1.Size = New System.Drawing.Size(733, 121)
Me.KryptonHeaderGroup1.TabIndex = 0
Me.KryptonHeaderGroup1.ValuesPrimary.Heading = "Generate Settings"
Me.KryptonHeaderGroup1.ValuesPrimary.Image = Nothing
'
'btnClose
'
Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
Me.btnClose.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Close
Me.btnClose.Location = New System.Drawing.Point(638, 3)
Me.btnClose.Name = "btnClose"
Me.btnClose.Size = New System.Drawing.Size(90, 28)
Me.btnClose.TabIndex = 7
Me.btnClose.Text = ""
'
'btnSaveSQL
'
Me.btnSaveSQL.AllowResize = True
Me.btnSaveSQL.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Save
Me.btnSaveSQL.Location = New System.Drawing.Point(130, 66)
Me.btnSaveSQL.Name = "btnSaveSQL"
Me.btnSaveSQL.Size = New System.Drawing.Size(119, 28)
Me.btnSaveSQL.TabIndex = 6
Me.btnSaveSQL.Text = "Save to File"
'
'btnDisplaySQL
'
Me.btnDisplaySQL.AllowResize = True
Me.btnDisplaySQL.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Back
Me.btnDisplaySQL.Location = New System.Drawing.Point(5, 66)
Me.btnDisplaySQL.Name = "btnDisplaySQL"
Me.btnDisplaySQL.Size = New System.Drawing.Size(119, 28)
Me.btnDisplaySQL.TabIndex = 5
Me.btnDisplaySQL.Text = "Display Below"
'
'chkInsertPK
'
Me.chkInsertPK.BackColor = System.Drawing.Color.Transparent
Me.chkInsertPK.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
Me.chkInsertPK.Location = New System.Drawing.Point(344, 6)
Me.chkInsertPK.Name = "chkInsertPK"
Me.chkInsertPK.Size = New System.Drawing.Size(71, 20)
Me.chkInsertPK.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
Me.chkInsertPK.TabIndex = 2
Me.chkInsertPK.Text = "Insert PK"
'
'txtPrimaryColumn
'
Me.txtPrimaryColumn.ForeColor = System.Drawing.SystemColors.WindowText
Me.txtPrimaryColumn.HiddenValue = Nothing
Me.txtPrimaryColumn.Location = New System.Drawing.Point(220, 6)
Me.txtPrimaryColumn.Name = "txtPrimaryColumn"
Me.txtPrimaryColumn.Size = New System.Drawing.Size(118, 20)
Me.txtPrimaryColumn.TabIndex = 1
Me.txtPrimaryColumn.WatermarkText = "Primary Col Name"
'
'txtTablename
'
Me.txtTablename.ForeColor = System.Drawing.SystemColors.WindowText
Me.txtTablename.HiddenValue = Nothing
Me.txtTablename.Location = New System.Drawing.Point(96, 6)
Me.txtTablename.Name = "txtTablename"
Me.txtTablename.Size = New System.Drawing.Size(118, 20)
Me.txtTablename.TabIndex = 0
'
'radUpdate
'
Me.radUpdate.BackColor = System.Drawing.Color.Transparent
Me.radUpdate.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
Me.radUpdate.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
Me.radUpdate.Location = New System.Drawing.Point(174, 32)
Me.radUpdate.Name = "radUpdate"
Me.radUpdate.Size = New System.Drawing.Size(75, 20)
Me.radUpdate.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
Me.radUpdate.TabIndex = 4
Me.radUpdate.Text = "UPDATE"
'
'radInsert
'
Me.radInsert.BackColor = System.Drawing.Color.Transparent
Me.radInsert.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
Me.radInsert.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
Me.radInsert.Checked = True
Me.radInsert.CheckState = System.Windows.Forms.CheckState.Checked
Me.radInsert.CheckValue = "Y"
Me.radInsert.Location = New System.Drawing.Point(96, 32)
Me.radInsert.Name = "radInsert"
Me.radInsert.Size = New System.Drawing.Size(72, 20)
Me.radInsert.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
Me.radInsert.TabIndex = 3
Me.radInsert.Text = "INSERT"
'
'LabelX2
'
Me.LabelX2.BackColor = System.Drawing.Color.Transparent
Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
Me.LabelX2.Location = New System.Drawing.Point(5, 32)
Me.LabelX2.Name = "LabelX2"
Me.LabelX2.Size = New System.Drawing.Size(85, 20)
Me.LabelX2.TabIndex = 0
Me.LabelX2.Text = "Statements"
'
'LabelX1
'
Me.LabelX1.BackColor = System.Drawing.Color.Transparent
Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
Me.LabelX1.Location = New System.Drawing.Point(5, 6)
Me.LabelX1.Name = "LabelX1"
Me.LabelX1.Size = New System.Drawing.Size(85, 20)
Me.LabelX1.TabIndex = 0
Me.LabelX1.Text = "Table name"
'
'txtSQL
'
Me.txtSQL.CodeSnipptSize = New System.Drawing.Size(100, 100)
Me.txtSQL.Configurator = config1
Me.txtSQL.Dock = System.Windows.Forms.DockStyle.Fill
Me.txtSQL.IndicatorMarginBackColor = System.Drawing.Color.Empty
Me.txtSQL.LineNumbersFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
Me.txtSQL.Location = New System.Drawing.Point(0, 121)
Me.txtSQL.Name = "txtSQL"
Me.txtSQL.RenderRightToLeft = False
Me.txtSQL.SaveOnClose = False
Me.txtSQL.ScrollPosition = New System.Drawing.Point(0, 0)
Me.txtSQL.Size = New System.Drawing.Size(733, 340)
Me.txtSQL.StatusBarSettings.StatusPanel.MinWidth = 70
Me.txtSQL.StatusBarSettings.TextPanel.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
Me.txtSQL.TabIndex = 1
Me.txtSQL.Text = ""
Me.txtSQL.VisualColumn = 1
'
'chkSelectionOnly
'
Me.chkSelectionOnly.BackColor = System.Drawing.Color.Transparent
Me.chkSelectionOnly.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
Me.chkSelectionOnly.Location = New System.Drawing.Point(344, 32)
Me.chkSelectionOnly.Name = "chkSelectionOnly"
Me.chkSelectionOnly.Size = New System.Drawing.Size(100, 20)
Me.chkSelectionOnly.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
Me.chkSelectionOnly.TabIndex = 8
Me.chkSelectionOnly.Text = "Selection Only"
'
'GenerateSQL
'
Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
Me.ClientSize = New System.Drawing.Size(733, 461)
Me.Controls.Add(Me.txtSQL)
Me.Controls.Add(Me.KryptonHeaderGroup1)
Me.Name = "GenerateSQL"
Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
Me.Text = "Generate SQL Statements"
CType(Me.KryptonHeaderGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
Me.KryptonHeaderGroup1.Panel.ResumeLayout(False)
CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).EndInit()
Me.KryptonHeaderGroup1.ResumeLayout(False)
CType(Me.txtPrimaryColumn, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.txtTablename, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.txtSQL, System.ComponentModel.ISupportInitialize).EndInit()
Me.ResumeLayout(False)

End Sub
    Friend WithEvents KryptonHeaderGroup1 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents btnClose As BrareNex.SharedControls.DialogButton
    Friend WithEvents btnSaveSQL As BrareNex.SharedControls.DialogButton
    Friend WithEvents btnDisplaySQL As BrareNex.SharedControls.DialogButton
    Friend WithEvents chkInsertPK As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents txtPrimaryColumn As BrareNex.SharedControls.PRTextbox
    Friend WithEvents txtTablename As BrareNex.SharedControls.PRTextbox
    Friend WithEvents radUpdate As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents radInsert As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents txtSQL As Syncfusion.Windows.Forms.Edit.EditControl
    Friend WithEvents chkSelectionOnly As DevComponents.DotNetBar.Controls.CheckBoxX

End Class
