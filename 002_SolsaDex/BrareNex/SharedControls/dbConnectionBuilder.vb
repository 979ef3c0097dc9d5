Imports BrareNex.Libraries

Namespace BrareNex.SharedControls

    ''' <summary>
    ''' The dialog that builds a dbConnection: the source type, the connection string or file, and
    ''' the SQL select, worksheet or table. Open it with Show_Build.
    ''' </summary>
    Public Class dbConnectionBuilder
        Inherits Form

        ''' <summary>
        ''' All controls sit at fixed pixel positions set in New on a fixed-border dialog; only the
        ''' connection box and Browse are anchored.
        ''' </summary>
        Private ReadOnly lblType As New Label With {.Text = "Source Type", .AutoSize = False}
        Private ReadOnly cboType As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        ''' <summary>
        ''' This caption and lblSelect's are set for each source type by ShowCaptions in
        ''' cboType_SelectedIndexChanged.
        ''' </summary>
        Private ReadOnly lblConnection As New Label With {.AutoSize = False}
        Private WithEvents txtConnection As New TextBox
        Private WithEvents btnBrowse As New Button With {.Text = "Browse..."}
        Private ReadOnly lblSelect As New Label With {.AutoSize = False}
        ''' <summary>
        ''' The SQL box for Sql sources; it shares its place with cboSelect and only one of the two
        ''' is visible at a time.
        ''' </summary>
        Private ReadOnly txtSelect As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical, .AcceptsReturn = True}
        ''' <summary>
        ''' The name box for file sources; DropDown lets a name be typed as well as picked from the
        ''' worksheets or tables listed.
        ''' </summary>
        Private WithEvents cboSelect As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDown}
        Private WithEvents btnOk As New DialogButton With {.ButtonType = DialogButton.ButtonTypeEnum.buttonOk}
        Private WithEvents btnCancel As New DialogButton With {.ButtonType = DialogButton.ButtonTypeEnum.buttonCancel}

        Private Sub New()
            MyBase.New()
            Text = "Data Source"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(560, 290)

            lblType.SetBounds(12, 15, 110, 20)
            cboType.SetBounds(126, 12, 220, 21)
            ' The order must match DataSourceTypeEnum (0 Sql, 1 MSExcel, 2 DataTable): SourceType
            ' casts the index straight to the enum and Show_Build casts the enum back to an index.
            cboType.Items.AddRange(New Object() {"Database (SQL through ODBC)", "Excel Workbook", "XML DataSet File"})
            lblConnection.SetBounds(12, 45, 110, 20)
            txtConnection.SetBounds(126, 42, 336, 20)
            txtConnection.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            btnBrowse.SetBounds(468, 40, 80, 24)
            btnBrowse.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            lblSelect.SetBounds(12, 75, 110, 20)
            txtSelect.SetBounds(126, 72, 422, 166)
            txtSelect.Font = New Font(FontFamily.GenericMonospace, 9)
            ' Same top-left as txtSelect, so the two overlap and the type handler shows just one.
            cboSelect.SetBounds(126, 72, 336, 21)
            btnCancel.Location = New Point(12, 250)
            btnOk.Location = New Point(458, 250)
            ' Enter clicks OK and Esc Cancel; btnOk_Click sets DialogResult only when both fields
            ' are filled, so Enter on empty fields leaves the dialog open.
            AcceptButton = btnOk
            CancelButton = btnCancel

            Controls.AddRange(New Control() {lblType, cboType, lblConnection, txtConnection, btnBrowse, lblSelect, txtSelect, cboSelect, btnCancel, btnOk})
            ' The first index change comes from Show_Build setting SelectedIndex, and that call
            ' lays out the controls for the starting type.
            AddHandler cboType.SelectedIndexChanged, AddressOf cboType_SelectedIndexChanged
        End Sub

        Private ReadOnly Property SourceType As DataSourceTypeEnum
            Get
                ' Math.Max turns no selection (-1) into 0, which is Sql.
                Return CType(Math.Max(cboType.SelectedIndex, 0), DataSourceTypeEnum)
            End Get
        End Property

        ''' <summary>Shows the controls and captions that suit the source type.</summary>
        Private Sub cboType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim IsFile As Boolean = (SourceType <> DataSourceTypeEnum.Sql)
            ' The select text moves between the SQL box and the name box.
            If IsFile AndAlso txtSelect.Visible Then cboSelect.Text = txtSelect.Text
            If Not IsFile AndAlso cboSelect.Visible Then txtSelect.Text = cboSelect.Text
            txtSelect.Visible = Not IsFile
            cboSelect.Visible = IsFile
            btnBrowse.Visible = IsFile
            ' For files the box ends 6 pixels before Browse (468 - 6 - 126 = 336 wide); for Sql it
            ' reaches the SQL box's right edge (126 + 422 - 126 = 422 wide).
            txtConnection.Width = If(IsFile, btnBrowse.Left - 6, txtSelect.Right) - txtConnection.Left
            dbConnectionControl.ShowCaptions(SourceType, lblConnection, lblSelect)
            ' The type changed, so the file is read again as the new kind, or the list is emptied
            ' for Sql.
            ListSourceNames()
        End Sub

        Private Property SelectText As String
            Get
                ' Both boxes hold text, so the one that suits the type is read.
                Return If(SourceType = DataSourceTypeEnum.Sql, txtSelect.Text, cboSelect.Text)
            End Get
            Set(ByVal value As String)
                txtSelect.Text = value
                ' Both are set so the value is in place whichever box the type shows.
                cboSelect.Text = value
            End Set
        End Property

        Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
            Dim dlg As New OpenFileDialog
            If SourceType = DataSourceTypeEnum.MSExcel Then
                dlg.Title = "Open Excel Workbook"
                dlg.Filter = "Excel Workbooks|*.xlsx;*.xls"
            Else
                dlg.Title = "Open XML Dataset"
                dlg.Filter = "XML Files|*.xml"
            End If
            If txtConnection.Text.Trim <> "" Then dlg.FileName = txtConnection.Text.Trim
            If dlg.ShowDialog(Me) = DialogResult.OK Then txtConnection.Text = dlg.FileName
        End Sub

        ''' <summary>
        ''' Lists the file's worksheets or tables in the name box as soon as the source type or an
        ''' existing file is set, so the list shows when the box first opens.
        ''' </summary>
        Private Sub ListSourceNames() Handles txtConnection.TextChanged
            ' The typed name is kept and put back afterwards, so refilling the list does not lose
            ' it.
            Dim Current As String = cboSelect.Text
            cboSelect.Items.Clear()
            ' This runs on each keystroke in the connection box; a file is opened only once the
            ' text names an existing file, and a Sql source just leaves the list empty.
            If SourceType <> DataSourceTypeEnum.Sql AndAlso IO.File.Exists(txtConnection.Text.Trim) Then
                Try
                    Cursor = Cursors.WaitCursor
                    ' A file that cannot be read shows the error and leaves the list empty; the
                    ' dialog stays open.
                    cboSelect.Items.AddRange(New dbConnection(SourceType, txtConnection.Text.Trim).GetSourceNames().ToArray)
                Catch ex As Exception
                    ErrorBox.Show(ex, "Error Reading File", Me)
                Finally
                    Cursor = Cursors.Default
                End Try
            End If
            cboSelect.Text = Current
        End Sub

        Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
            ' Both fields must be filled and the message names them with the current captions; the
            ' source itself is not opened or checked here.
            If txtConnection.Text.Trim = "" OrElse SelectText.Trim = "" Then
                MsgBox(String.Format("Please enter the {0} and the {1}.", lblConnection.Text, lblSelect.Text), MsgBoxStyle.Exclamation, Text)
                Return
            End If
            ' Setting DialogResult closes the modal dialog and ends ShowDialog in Show_Build.
            DialogResult = DialogResult.OK
        End Sub

        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
            DialogResult = DialogResult.Cancel
        End Sub

        ''' <summary>
        ''' Shows the dialog and returns the connection built, or on Cancel Nothing (Conn itself
        ''' with ReturnConnOnCancel).
        ''' </summary>
        ''' <param name="Conn">The connection to start from; may be Nothing.</param>
        ''' <param name="Objective">What the connection is for; it names the dialog.</param>
        ''' <param name="LockSourceType">Keeps the source type of Conn.</param>
        ''' <param name="Owner">The window the dialog belongs to.</param>
        ''' <param name="NewConnection">Starts from a blank connection whatever Conn is.</param>
        ''' <param name="ReturnConnOnCancel">Cancel returns Conn instead of Nothing.</param>
        Public Shared Function Show_Build(ByVal Conn As dbConnection, ByVal Objective As dbConnection.ObjectiveEnum, ByVal LockSourceType As Boolean, ByVal Owner As IWin32Window, ByVal NewConnection As Boolean, ByVal ReturnConnOnCancel As Boolean) As dbConnection
            ' Using disposes the form after ShowDialog returns, because a closed modal form is
            ' only hidden.
            Using dlg As New dbConnectionBuilder
                Select Case Objective
                    Case dbConnection.ObjectiveEnum.MakeDataEdits : dlg.Text = "Data Source to Load"
                    Case dbConnection.ObjectiveEnum.DataFetch : dlg.Text = "Data Source of the Sheet"
                    Case dbConnection.ObjectiveEnum.ExportSource : dlg.Text = "Data Source to Import From"
                End Select
                ' Conn is never changed: the dialog is filled from its values and OK returns a new
                ' dbConnection.
                Dim Start As dbConnection = If(NewConnection OrElse Conn Is Nothing, New dbConnection(DataSourceTypeEnum.Sql, ""), Conn)
                ' Setting the index raises cboType_SelectedIndexChanged, which sets visibility and
                ' captions; setting the connection text next raises ListSourceNames for that file.
                dlg.cboType.SelectedIndex = Start.DataSourceType
                ' With the type locked, the connection and the select can still be edited.
                dlg.cboType.Enabled = Not LockSourceType
                dlg.txtConnection.Text = Start.ConnectionString
                ' Set after the type so the type change does not move it between boxes, and it is
                ' written into both.
                dlg.SelectText = Start.SqlSelect

                ' Closing by the title bar also counts as Cancel here.
                If dlg.ShowDialog(Owner) <> DialogResult.OK Then
                    ' Conn is returned as passed, so this may still be Nothing.
                    If ReturnConnOnCancel Then Return Conn
                    Return Nothing
                End If
                ' Only the connection string is trimmed; the select is kept as typed, and
                ' ReadTable trims worksheet and table names itself.
                Return New dbConnection(dlg.SourceType, dlg.txtConnection.Text.Trim) With {.SqlSelect = dlg.SelectText}
            End Using
        End Function

    End Class

End Namespace
