' A dialog for editing the DataSheet of a DataGrid. The constructor copies the sheet's name, null
' text, SQL table and key settings, connection and column mappings into the form's controls. OK
' writes them back, can reload the grid from its source, then closes. Cancel closes without
' writing anything. Grid row 0 is a header, so mapping i sits in row i+1, with its key, target,
' quotes flag and null SQL in columns 1 to 4.
Imports BrareNex.Libraries
Imports BrareNex.SharedControls

Friend Class ManageDataSheet
    Private ParentCtl As DataGrid = Nothing
    Private DataObj As DataSheet = Nothing

    ''' <summary>
    ''' InitializeComponent must run before LoadData, because LoadData fills the controls it
    ''' creates.
    ''' </summary>
    Public Sub New(ByRef Caller As DataGrid)
        MyBase.New()

        InitializeComponent()
        ParentCtl = Caller
        DataObj = Caller.DataSheet
        LoadData()
    End Sub

    ''' <summary>
    ''' The connection is held only by the connection control, so OK reads whatever that control
    ''' holds at the time.
    ''' </summary>
    Private Property cnSource() As dbConnection
        Get
            Return DbConnectionControl1.Connection
        End Get
        Set(ByVal value As dbConnection)
            DbConnectionControl1.Connection = value
        End Set
    End Property

    Private Sub LoadData()

        txtSheetName.SetValue(DataObj.SheetName)
        txtNullDisplayText.SetValue(DataObj.NullDisplayText)
        txtPrimaryKeyColumn.SetValue(DataObj.SqlPrimaryKeyColumn)
        txtSqlTableName.SetValue(DataObj.SqlTableName)
        chkPkInserts.Checked = DataObj.SqlPrimaryKeyInsertable
        cnSource = New dbConnection(DataObj.DataSource)
        ' One header row plus one row per mapping. For example, 3 mappings give 4 rows, with data
        ' in rows 1 to 3.
        grdMappings.Rows.Count = 1 + DataObj.Mappings.Count

        chkMerge.Checked = DataObj.MergeDataset

        For i As Integer = 0 To DataObj.Mappings.Count - 1
            grdMappings.SetData(i + 1, 1, DataObj.Mappings.Item(i).Key)
            grdMappings.SetData(i + 1, 2, DataObj.Mappings.Item(i).TargetName)
            grdMappings.SetData(i + 1, 3, DataObj.Mappings.Item(i).UseQuotes)
            grdMappings.SetData(i + 1, 4, DataObj.Mappings.Item(i).NullSQL)
            ' The original mapping object is kept on its row, but OK builds fresh ColumnMapping
            ' objects and does not read it back.
            grdMappings.Rows.Item(i + 1).UserData = DataObj.Mappings.Item(i)
        Next i

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            Dim Map As ColumnMapping
            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()

            ' A name edited to blank exits before anything is written, so the dialog stays open.
            ' Finally still restores the cursor. A name that is blank but unchanged passes
            ' through.
            If Me.txtSheetName.HasChanged = True Then
                If Me.txtSheetName.Text.Trim = "" Then Exit Sub
            End If

            DataObj.SheetName = txtSheetName.Text.Trim
            DataObj.DataSource = cnSource
            ' The grid's tab caption follows the new sheet name.
            ParentCtl.AttachedTab.Text = txtSheetName.Text.Trim
            DataObj.MergeDataset = chkMerge.Checked
            DataObj.NullDisplayText = txtNullDisplayText.Text
            DataObj.SqlPrimaryKeyColumn = txtPrimaryKeyColumn.Text.Trim
            DataObj.SqlTableName = txtSqlTableName.Text.Trim
            DataObj.SqlPrimaryKeyInsertable = chkPkInserts.Checked

            ' The list is rebuilt from the grid. If any row throws, the Catch shows the error and
            ' leaves the settings above applied, the mappings partly rebuilt, and the dialog open.
            DataObj.Mappings.Clear()

            'Mappings
            For i As Integer = 1 To grdMappings.Rows.Count - 1
                'Column Mappings
                Map = New ColumnMapping(Convert.ToString(grdMappings.GetData(i, 1)), Convert.ToString(grdMappings.GetData(i, 2)), grdMappings.GetCellCheck(i, 3) = C1.Win.C1FlexGrid.CheckEnum.Checked)
                ' An empty cell gives an empty string, since Convert.ToString turns Nothing into
                ' String.Empty.
                Map.NullSQL = Convert.ToString(grdMappings.GetData(i, 4)).Trim
                DataObj.Mappings.Add(Map)
            Next i

            ' The reload runs only after every setting and mapping has been written back.
            If chkReloadData.Checked Then
                ParentCtl.ReloadFromSource(Nothing)
            End If

            Me.Close()
        Catch ex As Exception
            ErrorBox.Show(ex, "Error Saving Settings", Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()
            ' The current connection is handed to the builder, and the connection it returns
            ' replaces it in the control.
            cnSource = dbConnectionBuilder.Show_Build(cnSource, dbConnection.ObjectiveEnum.DataFetch, False, Me, False, True)

        Catch ex As Exception

        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub btnClearMappings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearMappings.Click
        ' Only the header row is left. The sheet keeps its mappings until OK rebuilds the list,
        ' which is then empty.
        grdMappings.Rows.Count = 1
    End Sub

End Class
