<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataGrid
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.grdData = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Bar1 = New DevComponents.DotNetBar.Bar()
        Me.LabelItem2 = New DevComponents.DotNetBar.LabelItem()
        Me.lblRow = New DevComponents.DotNetBar.LabelItem()
        Me.LabelItem1 = New DevComponents.DotNetBar.LabelItem()
        Me.lblColumn = New DevComponents.DotNetBar.LabelItem()
        Me.lblCounts = New DevComponents.DotNetBar.LabelItem()
        Me.ContextMenuBar1 = New DevComponents.DotNetBar.ContextMenuBar()
        Me.cmGridActions = New DevComponents.DotNetBar.ButtonItem()
        Me.biRowDelete = New DevComponents.DotNetBar.ButtonItem()
        Me.biColDelete = New DevComponents.DotNetBar.ButtonItem()
        CType(Me.grdData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ContextMenuBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdData
        '
        Me.grdData.AllowDelete = True
        Me.grdData.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Both
        Me.grdData.AutoClipboard = True
        Me.grdData.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.grdData.ClipboardCopyMode = C1.Win.C1FlexGrid.ClipboardCopyModeEnum.DataOnly
        Me.grdData.ColumnInfo = "5,1,0,0,0,95,Columns:"
        Me.ContextMenuBar1.SetContextMenuEx(Me.grdData, Me.cmGridActions)
        Me.grdData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdData.Location = New System.Drawing.Point(0, 19)
        Me.grdData.Name = "grdData"
        Me.grdData.Rows.Count = 5
        Me.grdData.Rows.DefaultSize = 19
        Me.grdData.Size = New System.Drawing.Size(491, 331)
        Me.grdData.TabIndex = 0
        Me.grdData.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Bar1
        '
        Me.Bar1.AntiAlias = True
        Me.Bar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Bar1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Bar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItem2, Me.lblRow, Me.LabelItem1, Me.lblColumn, Me.lblCounts})
        Me.Bar1.Location = New System.Drawing.Point(0, 0)
        Me.Bar1.Name = "Bar1"
        Me.Bar1.Size = New System.Drawing.Size(491, 19)
        Me.Bar1.Stretch = True
        Me.Bar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Bar1.TabIndex = 1
        Me.Bar1.TabStop = False
        Me.Bar1.Text = "Bar1"
        '
        'LabelItem2
        '
        Me.LabelItem2.ForeColor = System.Drawing.Color.Gray
        Me.LabelItem2.Name = "LabelItem2"
        Me.LabelItem2.Text = "Cell"
        '
        'lblRow
        '
        Me.lblRow.Name = "lblRow"
        Me.lblRow.Text = "1"
        '
        'LabelItem1
        '
        Me.LabelItem1.Name = "LabelItem1"
        Me.LabelItem1.Text = ":"
        '
        'lblColumn
        '
        Me.lblColumn.Name = "lblColumn"
        Me.lblColumn.Text = "1"
        '
        'lblCounts
        '
        Me.lblCounts.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.lblCounts.Name = "lblCounts"
        Me.lblCounts.Text = "0 Rows, 0 Columns"
        '
        'ContextMenuBar1
        '
        Me.ContextMenuBar1.AntiAlias = True
        Me.ContextMenuBar1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ContextMenuBar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.cmGridActions})
        Me.ContextMenuBar1.Location = New System.Drawing.Point(60, 182)
        Me.ContextMenuBar1.Name = "ContextMenuBar1"
        Me.ContextMenuBar1.Size = New System.Drawing.Size(75, 25)
        Me.ContextMenuBar1.Stretch = True
        Me.ContextMenuBar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ContextMenuBar1.TabIndex = 2
        Me.ContextMenuBar1.TabStop = False
        Me.ContextMenuBar1.Text = "ContextMenuBar1"
        '
        'cmGridActions
        '
        Me.cmGridActions.AutoExpandOnClick = True
        Me.cmGridActions.Name = "cmGridActions"
        Me.cmGridActions.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.biRowDelete, Me.biColDelete})
        Me.cmGridActions.Text = "Grid Actions"
        '
        'biRowDelete
        '
        Me.biRowDelete.Image = Global.SolsaDex.My.Resources.Resources.tbrDelete16
        Me.biRowDelete.Name = "biRowDelete"
        Me.biRowDelete.Text = "Delete Row"
        '
        'biColDelete
        '
        Me.biColDelete.BeginGroup = True
        Me.biColDelete.Image = Global.SolsaDex.My.Resources.Resources.tbrDelete16
        Me.biColDelete.Name = "biColDelete"
        Me.biColDelete.Text = "Delete Column"
        '
        'DataGrid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ContextMenuBar1)
        Me.Controls.Add(Me.grdData)
        Me.Controls.Add(Me.Bar1)
        Me.Name = "DataGrid"
        Me.Size = New System.Drawing.Size(491, 350)
        CType(Me.grdData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ContextMenuBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grdData As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Bar1 As DevComponents.DotNetBar.Bar
    Friend WithEvents LabelItem2 As DevComponents.DotNetBar.LabelItem
    Friend WithEvents lblRow As DevComponents.DotNetBar.LabelItem
    Friend WithEvents LabelItem1 As DevComponents.DotNetBar.LabelItem
    Friend WithEvents lblColumn As DevComponents.DotNetBar.LabelItem
    Friend WithEvents lblCounts As DevComponents.DotNetBar.LabelItem
    Friend WithEvents ContextMenuBar1 As DevComponents.DotNetBar.ContextMenuBar
    Friend WithEvents cmGridActions As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biRowDelete As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biColDelete As DevComponents.DotNetBar.ButtonItem
End Class
