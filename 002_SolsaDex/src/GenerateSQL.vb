' Turns a data grid's rows into SQL INSERT or UPDATE statements, either shown in an editor or
' written to a chosen file. The constructor fills the table name, key column and key-insert option
' from the grid's data sheet. Both buttons read those fields with the update and selection-only
' options, and pass generation to the grid. A large full-grid request offers to save to file
' instead.
Imports BrareNex.SharedControls
Imports BrareNex.Libraries


''' <summary>
''' Generates INSERT or UPDATE statements from the rows of a data grid
''' </summary>
''' <remarks></remarks>
Friend Class GenerateSQL
   ' Name of Control to scan and grab values for custom sql statement generation
   Private ParentCtl As DataGrid = Nothing

   Sub New(mParentCtl As DataGrid)
      InitializeComponent()
      txtSQL.ApplyConfiguration(Syncfusion.Windows.Forms.Edit.Enums.KnownLanguages.SQL)
      ParentCtl = mParentCtl
      Dim ds = ParentCtl.DataSheet

      ' These are defaults only; the user may edit them before generating.
      txtTablename.SetValue(ds.SqlTableName)
      txtPrimaryColumn.SetValue(ds.SqlPrimaryKeyColumn)
      chkInsertPK.Checked = ds.SqlPrimaryKeyInsertable

      ds = Nothing
   End Sub

   Private Function GetGeneratedSql() As List(Of String)
      Dim action As SqlGenerateActionEnum = SqlGenerateActionEnum.Insert
      If radUpdate.Checked Then action = SqlGenerateActionEnum.Update

      ' Insert is used unless the Update radio is checked, and the name fields are trimmed first.
      Return ParentCtl.GenerateSQL(txtTablename.Text.Trim, txtPrimaryColumn.Text.Trim, chkInsertPK.Checked, action, chkSelectionOnly.Checked)
   End Function

   Private Sub btnDisplaySQL_Click(sender As System.Object, e As System.EventArgs) Handles btnDisplaySQL.Click
      Try
         ' Selection-only skips this check, and the count is reduced by one, so 502 rows (501)
         ' prompts but 501 rows (500) does not.
         If chkSelectionOnly.Checked = False AndAlso ParentCtl.grdData.Rows.Count - 1 > 500 Then
            Dim result As MsgBoxResult = MsgBox("There are more than 500 statements that will be generated which may take a long time to display.  Would you rather like to save them to file?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, "Large Batch Request")

            Select Case result
               Case MsgBoxResult.Cancel
                  Exit Sub
               Case MsgBoxResult.Yes
                  ' Yes saves through the save handler and skips the display, No falls through to
                  ' display, and Cancel exits.
                  btnSaveSQL_Click(sender, e)
                  Exit Sub
            End Select
         End If

         Me.Cursor = Cursors.WaitCursor
         ' Lets the wait cursor appear before generation ties up the UI thread.
         Application.DoEvents()

         ' The statements are joined with vbCrLf between them.
         txtSQL.Text = GetGeneratedSql().ToArray.ToString(vbCrLf, "", "", "", "", "")
      Catch ex As System.Exception
         ErrorBox.Show(ex, "Error Generating SQL", Nothing)
      Finally
         Me.Cursor = Cursors.Default
      End Try
   End Sub

   Private Sub btnSaveSQL_Click(sender As System.Object, e As System.EventArgs) Handles btnSaveSQL.Click
      Dim sfd As SaveFileDialog = Nothing
      Try
         Me.Cursor = Cursors.WaitCursor
         Application.DoEvents()

         sfd = New SaveFileDialog()
         sfd.Title = "Save Generated SQL To"
         sfd.Filter = "SQL / Text Files|*.sql;*.txt"

         If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim action As SqlGenerateActionEnum = SqlGenerateActionEnum.Insert
            If radUpdate.Checked Then action = SqlGenerateActionEnum.Update

            ' Writes to the chosen path and runs only when the dialog returns OK.
            ParentCtl.GenerateSQL(sfd.FileName, txtTablename.Text.Trim, txtPrimaryColumn.Text.Trim, chkInsertPK.Checked, action, chkSelectionOnly.Checked)
         End If

      Catch ex As System.Exception
         ErrorBox.Show(ex, "Error Generating SQL", Nothing)
      Finally
         ' Disposes the dialog even when generation throws.
         If sfd IsNot Nothing Then sfd.Dispose()
         Me.Cursor = Cursors.Default
      End Try

   End Sub

   Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
      Me.Close()
   End Sub

End Class
