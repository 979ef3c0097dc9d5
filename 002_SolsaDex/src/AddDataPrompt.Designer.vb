<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddDataPrompt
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AddDataPrompt))
        Me.chkCheckForDuplicates = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.cboGridPK = New BrareNex.SharedControls.PRCombobox()
        Me.cboMergeOption = New BrareNex.SharedControls.PRComboboxButtonNew()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX5 = New DevComponents.DotNetBar.LabelX()
        Me.cboSourcePK = New BrareNex.SharedControls.PRComboboxExt()
        Me.chkCheckForDuplicatesNew = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnImportNow = New BrareNex.SharedControls.DialogButton()
        Me.btnOk = New BrareNex.SharedControls.DialogButton()
        Me.btnCancel = New BrareNex.SharedControls.DialogButton()
        Me.DbConnectionControl1 = New BrareNex.SharedControls.dbConnectionControl()
        CType(Me.cboGridPK,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.cboSourcePK,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Panel1.SuspendLayout
        Me.SuspendLayout
        '
        'chkCheckForDuplicates
        '
        Me.chkCheckForDuplicates.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkCheckForDuplicates.Location = New System.Drawing.Point(126, 144)
        Me.chkCheckForDuplicates.Name = "chkCheckForDuplicates"
        Me.chkCheckForDuplicates.Size = New System.Drawing.Size(310, 20)
        Me.chkCheckForDuplicates.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkCheckForDuplicates.TabIndex = 4
        Me.chkCheckForDuplicates.Text = "Update rows that already exist instead of adding new rows"
        '
        'cboGridPK
        '
        Me.cboGridPK.Enabled = false
        Me.cboGridPK.Location = New System.Drawing.Point(126, 172)
        Me.cboGridPK.Name = "cboGridPK"
        Me.cboGridPK.Size = New System.Drawing.Size(198, 21)
        Me.cboGridPK.TabIndex = 6
        '
        'cboMergeOption
        '
        Me.cboMergeOption.Location = New System.Drawing.Point(126, 117)
        Me.cboMergeOption.Name = "cboMergeOption"
        Me.cboMergeOption.NullImage = Nothing
        Me.cboMergeOption.ShowExtraText = true
        Me.cboMergeOption.Size = New System.Drawing.Size(198, 21)
        Me.cboMergeOption.TabIndex = 3
        '
        'LabelX1
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Location = New System.Drawing.Point(12, 117)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(108, 21)
        Me.LabelX1.TabIndex = 5
        Me.LabelX1.Text = "Merge Options"
        '
        'LabelX4
        '
        Me.LabelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX4.Location = New System.Drawing.Point(12, 172)
        Me.LabelX4.Name = "LabelX4"
        Me.LabelX4.Size = New System.Drawing.Size(108, 21)
        Me.LabelX4.TabIndex = 5
        Me.LabelX4.Text = "Primary Key (Grid)"
        '
        'LabelX5
        '
        Me.LabelX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX5.Location = New System.Drawing.Point(12, 199)
        Me.LabelX5.Name = "LabelX5"
        Me.LabelX5.Size = New System.Drawing.Size(108, 21)
        Me.LabelX5.TabIndex = 5
        Me.LabelX5.Text = "Primary Key (Src)"
        '
        'cboSourcePK
        '
        Me.cboSourcePK.ButtonAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.cboSourcePK.ButtonContextMenu = Nothing
        Me.cboSourcePK.ButtonImage = Nothing
        Me.cboSourcePK.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cboSourcePK.Enabled = false
        Me.cboSourcePK.Location = New System.Drawing.Point(126, 199)
        Me.cboSourcePK.Name = "cboSourcePK"
        Me.cboSourcePK.Size = New System.Drawing.Size(198, 21)
        Me.cboSourcePK.TabIndex = 7
        '
        'chkCheckForDuplicatesNew
        '
        Me.chkCheckForDuplicatesNew.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkCheckForDuplicatesNew.Location = New System.Drawing.Point(442, 144)
        Me.chkCheckForDuplicatesNew.Name = "chkCheckForDuplicatesNew"
        Me.chkCheckForDuplicatesNew.Size = New System.Drawing.Size(188, 20)
        Me.chkCheckForDuplicatesNew.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkCheckForDuplicatesNew.TabIndex = 5
        Me.chkCheckForDuplicatesNew.Text = "Do this for imported records too"
        Me.chkCheckForDuplicatesNew.Visible = false
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnImportNow)
        Me.Panel1.Controls.Add(Me.btnOk)
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 245)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(630, 41)
        Me.Panel1.TabIndex = 8
        '
        'btnImportNow
        '
        Me.btnImportNow.AllowResize = true
        Me.btnImportNow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnImportNow.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.Back
        Me.btnImportNow.Location = New System.Drawing.Point(396, 7)
        Me.btnImportNow.Name = "btnImportNow"
        Me.btnImportNow.Size = New System.Drawing.Size(110, 28)
        Me.btnImportNow.TabIndex = 1
        Me.btnImportNow.Text = "Import Now"
        '
        'btnOk
        '
        Me.btnOk.AllowResize = true
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnOk.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.buttonOk
        Me.btnOk.Location = New System.Drawing.Point(512, 7)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(110, 28)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "Import && Close"
        '
        'btnCancel
        '
        Me.btnCancel.AllowResize = true
        Me.btnCancel.ButtonType = BrareNex.SharedControls.DialogButton.ButtonTypeEnum.buttonCancel
        Me.btnCancel.Location = New System.Drawing.Point(8, 7)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(110, 28)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = ""
        '
        'DbConnectionControl1
        '
        Me.DbConnectionControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.DbConnectionControl1.BackColor = System.Drawing.Color.Transparent
        Me.DbConnectionControl1.Connection = CType(resources.GetObject("DbConnectionControl1.Connection"),BrareNex.Libraries.dbConnection)
        Me.DbConnectionControl1.ConnectionString = ""
        Me.DbConnectionControl1.ControlLeft = 114
        Me.DbConnectionControl1.DataSourceType = BrareNex.Libraries.DataSourceTypeEnum.Sql
        Me.DbConnectionControl1.Location = New System.Drawing.Point(12, 8)
        Me.DbConnectionControl1.MinimumSize = New System.Drawing.Size(440, 78)
        Me.DbConnectionControl1.Name = "DbConnectionControl1"
        Me.DbConnectionControl1.RecordSource = ""
        Me.DbConnectionControl1.Size = New System.Drawing.Size(610, 103)
        Me.DbConnectionControl1.TabIndex = 0
        '
        'AddDataPrompt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(630, 286)
        Me.Controls.Add(Me.DbConnectionControl1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cboMergeOption)
        Me.Controls.Add(Me.cboSourcePK)
        Me.Controls.Add(Me.cboGridPK)
        Me.Controls.Add(Me.chkCheckForDuplicatesNew)
        Me.Controls.Add(Me.chkCheckForDuplicates)
        Me.Controls.Add(Me.LabelX5)
        Me.Controls.Add(Me.LabelX4)
        Me.Controls.Add(Me.LabelX1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = false
        Me.Name = "AddDataPrompt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add Data from Another Source"
        CType(Me.cboGridPK,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.cboSourcePK,System.ComponentModel.ISupportInitialize).EndInit
        Me.Panel1.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents chkCheckForDuplicates As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents cboGridPK As BrareNex.SharedControls.PRCombobox
    Friend WithEvents cboMergeOption As BrareNex.SharedControls.PRComboboxButtonNew
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX4 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX5 As DevComponents.DotNetBar.LabelX
    Friend WithEvents cboSourcePK As BrareNex.SharedControls.PRComboboxExt
    Friend WithEvents chkCheckForDuplicatesNew As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnImportNow As BrareNex.SharedControls.DialogButton
    Friend WithEvents btnOk As BrareNex.SharedControls.DialogButton
    Friend WithEvents btnCancel As BrareNex.SharedControls.DialogButton
    Friend WithEvents DbConnectionControl1 As BrareNex.SharedControls.dbConnectionControl
End Class
