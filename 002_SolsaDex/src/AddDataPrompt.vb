' Appends rows from a database connection into an existing grid, letting the user choose how
' unmatched columns are handled and whether rows are matched by key. The constructor fills the
' merge options and the grid key list from the grid's column captions. The source key list is
' filled on demand from the connection's field names. Both the OK and Import Now buttons run
' ImportNow, which checks the choices and passes them to the grid's AddData; only OK closes the
' form, and only on success.
Imports BrareNex.Libraries
Imports BrareNex.SharedControls

Friend Class AddDataPrompt
    Inherits System.Windows.Forms.Form

    Private Sheet As DataGrid = Nothing
    ''' <summary>
    ''' Grd is kept in Sheet as the grid that ImportNow adds data into.
    ''' </summary>
    Public Sub New(ByRef Grd As DataGrid)
        Me.InitializeComponent()
        ' These item IDs are later cast to MissingSchemaAction, where 2 is Ignore and 1 is Add;
        ' selecting index 0 makes Ignore the default.
        Me.cboMergeOption.Items.Add(2, "Ignore Missing Columns", "Only columns that exist in both the data source and the grid will be populated.", Nothing)
        Me.cboMergeOption.Items.Add(1, "Add Missing Columns", "Columns from the data source that are not found on the grid, will be added", Nothing)
        Me.cboMergeOption.SelectedIndex = 0
        Me.Sheet = Grd
        ' Column 0 is skipped, so a grid with a single column gives an empty key list. Each
        ' caption serves as both the item key and its text.
        For intX As Integer = 1 To (Grd.grdData.Cols.Count - 1)
            Me.cboGridPK.Items.Add(Grd.grdData.Cols(intX).Caption, Grd.grdData.Cols(intX).Caption, -1)
        Next
        ' With no key columns to pick, updating existing rows cannot be chosen, and no key is read.
        If Me.cboGridPK.Items.Count = 0 Then
            Me.chkCheckForDuplicates.Enabled = False
        Else
            Me.cboGridPK.SelectedIndex = 0
        End If
    End Sub
    Private Property cnSource() As dbConnection
        Get
            Return DbConnectionControl1.Connection
        End Get
        Set(ByVal value As dbConnection)
            DbConnectionControl1.Connection = value
        End Set
    End Property
    ''' <summary>
    ''' Both key pickers and the extra option for new rows are usable only while duplicate checking
    ''' is on.
    ''' </summary>
    Private Sub chkCheckForDuplicates_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCheckForDuplicates.CheckedChanged
        Me.chkCheckForDuplicatesNew.Visible = Me.chkCheckForDuplicates.Checked
        Me.cboGridPK.Enabled = Me.chkCheckForDuplicates.Checked
        Me.cboSourcePK.Enabled = Me.chkCheckForDuplicates.Checked
    End Sub
    Private Sub cboSourcePK_ButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSourcePK.ButtonClicked
        Try
            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()

            ' The list is rebuilt on each click, so it always reflects the connection the control
            ' holds at that moment; any failure is reported and the list is left as cleared.
            Dim lstFields As List(Of String) = Me.cnSource.GetFieldNames()
            Me.cboSourcePK.Items.Clear()
            For intX As Integer = 0 To lstFields.Count - 1
                Me.cboSourcePK.Items.Add(lstFields(intX), lstFields(intX), -1)
            Next
            If Me.cboSourcePK.Items.Count > 0 Then Me.cboSourcePK.SelectedIndex = 0
        Catch ex As Exception
            ErrorBox.Show(ex, "Error Loading Column Names", Me)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub btnConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()

            Me.cnSource = dbConnectionBuilder.Show_Build(Me.cnSource, dbConnection.ObjectiveEnum.ExportSource, False, Me, False, True)
        Catch ex As Exception
            ErrorBox.Show(ex, "Error Building Connection", Nothing)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        If Me.ImportNow() Then
            Me.Close()
        End If
    End Sub
    Private Sub btnImportNow_Click(sender As System.Object, e As System.EventArgs) Handles btnImportNow.Click
        Me.ImportNow()
    End Sub


    ''' <summary>
    ''' Returns True only when AddData completes without an exception. Any exception returns False,
    ''' so OK leaves the form open.
    ''' </summary>
    Private Function ImportNow() As Boolean
        Try
            If Me.cnSource Is Nothing Then
                MsgBox("Invalid Data Source specified", MsgBoxStyle.Exclamation, "Invalid Option")
                Return False
            End If
            If Me.chkCheckForDuplicates.Checked Then
                ' The grid key must be picked from the list, but the source key only needs
                ' non-blank text, so a typed field name is accepted.
                If Me.cboGridPK.SelectedIndex < 0 OrElse Me.cboSourcePK.Text.Trim = "" Then
                    MsgBox("In order to check for duplicates, you must specify a primary key for both the Grid and Data Source.", MsgBoxStyle.Exclamation, "Invalid Option")
                    Return False
                End If
            End If
            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()

            ' The grid key is sent as an empty string when duplicate checking is off, while the
            ' source key text is sent unchanged in every case.
            Me.Sheet.AddData(Me.cnSource, CType(Me.cboMergeOption.SelectedItem.ID, MissingSchemaAction), Me.chkCheckForDuplicates.Checked, Me.chkCheckForDuplicatesNew.Checked, If(Me.chkCheckForDuplicates.Checked, Me.cboGridPK.SelectedItem.Text, ""), Me.cboSourcePK.Text)
            Return True
        Catch ex As Exception
            Return False
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function
End Class
