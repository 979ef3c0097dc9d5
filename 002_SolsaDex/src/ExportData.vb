' Shows a dialog that exports the grid passed to the constructor to Excel, XML or delimited text,
' depending on which tab is selected. The constructor fills the delimiter list. The list's change
' handler splits the chosen entry into start, separator and end boxes, which the text export reads
' later. The Save and OK buttons both call Save. Save keeps the dialog open, while OK closes it
' only after a successful export.
Imports BrareNex.SharedControls
Imports BrareNex.Libraries

Friend Class ExportData
    ''' <summary>
    ''' The grid that does the actual writing through its own export methods, set once in the
    ''' constructor.
    ''' </summary>
    Dim ParentCtl As DataGrid = Nothing

    Sub New(ByVal mParentCtl As DataGrid)
        MyBase.New()
        InitializeComponent()
        ParentCtl = mParentCtl
        cboTextColumns.Items.Clear()
        ' Each entry's code shows a field as "__" with its quoting and separator around it, and
        ' the change handler splits this code. Index 0, plain commas, is the default.
        cboTextColumns.Items.Add("__,__", "Comma:       Field1,Field2,etc.", -1)
        cboTextColumns.Items.Add("""__"",""__""", "Comma:       ""Field1"",""Field2"",etc.", -1)
        cboTextColumns.Items.Add("__" & vbTab & "__", "Tab:            Field1<tab>Field2<tab>etc.", -1)
        cboTextColumns.Items.Add("__;__", "Semicolon:  Field1;Field2;etc.", -1)
        cboTextColumns.Items.Add("__|__", "Pipe:            Field1|Field2|etc.", -1)
        cboTextColumns.SelectedIndex = 0
    End Sub


    Private Sub cboTextColumns_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTextColumns.SelectedIndexChanged
        ' If there is no selection or the split gives fewer than three parts, each failing line is
        ' skipped and that box keeps its previous text.
        On Error Resume Next
        ' Element 0 goes to GenerateCsv as the start text, element 1 as the separator and element
        ' 2 as the end text.
        Dim SplitCol() As String = dbConnection.GetTextSplitters(cboTextColumns.SelectedItem.Code)
        txtText_Start.Text = SplitCol(0)
        txtText_Comma.Text = SplitCol(1)
        txtText_End.Text = SplitCol(2)
    End Sub
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns False without writing if the active tab's filename is blank, if SaveToExcel reports
    ''' failure, or if an exception is caught and shown. PromptToOpen reaches only the Excel export.
    ''' XML and text fail only by exception.
    ''' </summary>
    Private Function Save(Optional ByVal PromptToOpen As Boolean = True) As Boolean
        Try
            Cursor = Cursors.WaitCursor
            ' Lets the wait cursor appear before the export blocks the UI thread.
            Application.DoEvents()
            If tabMain.SelectedTab.Name = tbiExcel.Name Then
                If txtFilenameXls.Text.Trim = "" Then Return False
                If Not ParentCtl.SaveToExcel(txtFilenameXls.Text, PromptToOpen) Then Return False
            ElseIf tabMain.SelectedTab.Name = tbiXML.Name Then
                If txtFilenameXML.Text.Trim = "" Then Return False
                ParentCtl.SaveXML(txtFilenameXML.Text)
            Else
                If txtFilenameTxt.Text.Trim = "" Then Return False
                ParentCtl.GenerateCsv(txtFilenameTxt.Text, txtText_Comma.Text, txtText_Start.Text, txtText_End.Text, True)
            End If
            Return True
        Catch ex As Exception
            ErrorBox.Show(ex, "Error Saving Data", Me)
            Return False
        Finally
            ' Restores the cursor on every path, including the early returns.
            Cursor = Cursors.Default
        End Try
    End Function

    Private Sub radXlVersionOld_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radXlVersionOld.CheckedChanged
        If radXlVersionOld.Checked = True Then
            ' The check ignores case but keeps the stem's case. For example, " Data.XLSX " trims
            ' to 9 characters, keeps the first 4 and becomes "Data.xls".
            If txtFilenameXls.Text.ToLower.Trim.EndsWith(".xlsx") = True Then
                txtFilenameXls.Text = txtFilenameXls.Text.Trim.Substring(0, txtFilenameXls.Text.Trim.Length - 5) & ".xls"
            End If
        End If
    End Sub

    Private Sub radXlVersionNew_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radXlVersionNew.CheckedChanged
        If radXlVersionNew.Checked = True Then
            ' "Report.xlsx" does not end in ".xls", so it is left alone. "Report.xls" keeps 10 − 4
            ' = 6 characters and becomes "Report.xlsx".
            If txtFilenameXls.Text.ToLower.Trim.EndsWith(".xls") = True Then
                txtFilenameXls.Text = txtFilenameXls.Text.Trim.Substring(0, txtFilenameXls.Text.Trim.Length - 4) & ".xlsx"
            End If
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Passes True so the Excel export may offer to open the file, and the dialog stays open.
        Save(True)
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If Save(False) = True Then
            Me.Close()
        End If
    End Sub

    Private Sub btnBrowseXls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseXls.Click
        Dim sfd As New SaveFileDialog
        With sfd
            .Title = "Export Worksheet to"
            .Filter = "Excel 2010 Workbooks|*.xlsx"
            ' The default filter is the new format, and it is replaced when the old version is
            ' checked. The chosen filename is not re-extended here.
            If radXlVersionOld.Checked = True Then .Filter = "Excel 97-2003 Workbooks|*.xls"
            .FileName = txtFilenameXls.Text
            If .ShowDialog = DialogResult.OK Then
                txtFilenameXls.Text = .FileName
            End If
        End With
    End Sub

    Private Sub btnBrowseTxt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseTxt.Click
        Dim sfd As New SaveFileDialog
        With sfd
            .Title = "Export Worksheet to"
            .Filter = "All Files|*.csv;*.txt;*.prn|CSV Files|*.csv|Text Files|*.txt|PRN Files|*.prn"
            .FileName = txtFilenameTxt.Text
            If .ShowDialog = DialogResult.OK Then
                txtFilenameTxt.Text = .FileName
            End If
        End With
    End Sub

    Private Sub btnBrowseXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseXML.Click
        Dim sfd As New SaveFileDialog
        With sfd
            .Title = "Export Worksheet to"
            .Filter = "XML Files|*.xml"
            .FileName = txtFilenameXML.Text
            If .ShowDialog = DialogResult.OK Then
                txtFilenameXML.Text = .FileName
            End If
        End With
    End Sub
End Class
