Imports System.Data.Odbc
Imports System.IO
Imports BrareNex.Libraries
Imports BrareNex.SharedControls
Imports DevComponents.DotNetBar
Imports SolsaDex
Imports Xunit

''' <summary>
''' The sheet jobs of the "Data Management" ribbon (Data Sheets and Data groups) and the tab strip:
''' new sheet from a source, copy, remove, settings, refresh and load from another source.
''' </summary>
Public Class SheetTests

#Region " Helpers "

    ''' <summary>
    ''' Runs Action while a timer answers the connection builder the way a user does: it picks the
    ''' source type of Conn, types its connection string, types its select or picks it from the
    ''' file's list of worksheets or tables, and clicks OK (Cancel when Conn is Nothing or the list
    ''' lacks it). Any other modal form (an error box) is answered with its first button. Returns
    ''' the caption of each form answered, in order.
    ''' </summary>
    Private Shared Function Building(ByVal Action As Action, ByVal Conn As dbConnection) As List(Of String)
        Dim Seen As New List(Of String)
        ' The tick runs many times while a dialog stays open. This set makes sure each form is
        ' filled in and clicked only once.
        Dim Answered As New HashSet(Of Form)
        Ticking(Action,
            Sub()
                ' The list is copied before the loop, because clicking a button can close a form
                ' and change OpenForms during the loop.
                For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
                    ' Non-modal forms such as the main window and the settings dialog are skipped.
                    ' Only dialogs that block the action are answered.
                    If Not frm.Modal OrElse Answered.Contains(frm) Then Continue For
                    Answered.Add(frm)
                    Seen.Add(frm.Text)
                    Dim Buttons As List(Of Button) = frm.Controls.OfType(Of Button).ToList
                    If TypeOf frm Is dbConnectionBuilder AndAlso Conn IsNot Nothing Then
                        ' The source type is set by index, which relies on the drop-down list
                        ' being in the same order as the DataSourceTypeEnum values.
                        frm.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDownList).SelectedIndex = Conn.DataSourceType
                        ' The connection string goes into the first single-line text box, which
                        ' keeps it apart from the multi-line select box.
                        frm.Controls.OfType(Of TextBox).First(Function(t) Not t.Multiline).Text = Conn.ConnectionString
                        Dim Picked As Boolean = True
                        If Conn.DataSourceType = DataSourceTypeEnum.Sql Then
                            ' A SQL source takes its select as typed text.
                            frm.Controls.OfType(Of TextBox).First(Function(t) t.Multiline).Text = Conn.SqlSelect
                        Else
                            Dim Names As ComboBox = frm.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                            ' Other sources pick the worksheet or table from the editable list.
                            ' IndexOf gives -1 when the name is missing, which leaves nothing
                            ' selected, so Picked is False and Cancel is clicked.
                            Names.SelectedIndex = Names.Items.IndexOf(Conn.SqlSelect)
                            Picked = (Names.SelectedIndex >= 0)
                        End If
                        Buttons.First(Function(b) b.Text = If(Picked, "OK", "Cancel")).PerformClick()
                    ElseIf TypeOf frm Is dbConnectionBuilder Then
                        ' With no connection given, the builder is always cancelled, which is how
                        ' the Cancel path of Load From is tested.
                        Buttons.First(Function(b) b.Text = "Cancel").PerformClick()
                    Else
                        ' Any other modal form, such as an error box, is answered with its first
                        ' button, and its caption is still recorded.
                        Buttons.First.PerformClick()
                    End If
                Next
            End Sub)
        Return Seen
    End Function

    ''' <summary>Pumps messages until Done gives True or ten seconds pass; returns Done's last answer.</summary>
    Private Shared Function WaitFor(ByVal Done As Func(Of Boolean)) As Boolean
        ' The ten-second limit stops a populate that never finishes from hanging the test run.
        Dim Until As Date = Date.Now.AddSeconds(10)
        While Not Done() AndAlso Date.Now < Until
            ' DoEvents lets queued work and its Populated event run on this thread while the loop
            ' waits.
            Application.DoEvents()
        End While
        ' Done is checked once more after the loop, so a success that arrives at the deadline
        ' still counts.
        Return Done()
    End Function

    ''' <summary>The settings dialog the handler opened (non-modal).</summary>
    Private Shared Function OpenSettings() As ManageDataSheet
        ' Single fails if the handler opened no settings dialog, or if an earlier one was left
        ' open.
        Return Application.OpenForms.OfType(Of ManageDataSheet).Single
    End Function

#End Region

#Region " New sheet from a source "

    <Fact>
    Public Sub NewSheet_FromPostgreSql_AddsLoadedSheet2()
        ' The "N" format gives 32 hex digits without dashes, so the name is a valid unquoted
        ' identifier and does not clash between runs.
        Dim Tbl As String = "sheettest_" & Guid.NewGuid().ToString("N")
        Using cn As New OdbcConnection(PgConnection)
            cn.Open()
            Execute(cn, "CREATE TABLE " & Tbl & " (id integer, name varchar(20))")
            ' The values are bound to the ? placeholders in order, giving two rows, ids 1 and 2.
            Execute(cn, "INSERT INTO " & Tbl & " (id, name) VALUES (?, ?), (?, ?)", 1, "Ann", 2, "Bob")
        End Using
        ' The Finally block drops the table even when an assertion fails.
        Try
            Using frm As New DataManager
                ' New Sheet opens the connection builder, which Building fills in with the
                ' database source and the ordered select.
                Dim Seen As List(Of String) = Building(Sub() ClickItem(frm.biNewSheet),
                    New dbConnection(DataSourceTypeEnum.Sql, PgConnection) With {.SqlSelect = "SELECT id, name FROM " & Tbl & " ORDER BY id"})

                Assert.Equal({"Data Source to Load"}, Seen)
                Assert.Equal(2, frm.tabMain.Tabs.Count)
                ' A new form already has Sheet1, so the new sheet is named Sheet2 and becomes the
                ' selected tab.
                Assert.Equal("Sheet2", frm.tabMain.SelectedTab.Text)
                Dim grd As DataGrid = SelectedGrid(frm)
                Assert.Equal("Sheet2", grd.DataSheet.SheetName)
                ' Three rows are the caption row plus the two inserted rows.
                Assert.Equal(3, grd.grdData.Rows.Count)
                Assert.Equal("id", grd.grdData.Cols(1).Caption)
                Assert.Equal("Bob", grd.grdData.GetDataDisplay(2, 2))
                ' GetUserData gives the typed value, the integer 2, while GetDataDisplay at 624
                ' gives the text shown.
                Assert.Equal(2, grd.grdData.GetUserData(2, 1))
                Assert.Equal(PgConnection, grd.DataSheet.DataSource.ConnectionString)
                ' The number column is mapped without quotes, the text column with them.
                Assert.False(grd.DataSheet.Mappings(0).UseQuotes)
                Assert.True(grd.DataSheet.Mappings(1).UseQuotes)
            End Using
        Finally
            DropTable(Tbl)
        End Try
    End Sub

    <Fact>
    Public Sub NewSheet_FromExcel_LoadsTheWorksheet()
        Dim Filename As String = TempName("Sheet", ".xlsx")
        Using eng As New Syncfusion.XlsIO.ExcelEngine
            ' The wanted worksheet is the second one, so a correct load has to pick it by name and
            ' not by position.
            Dim wb As Syncfusion.XlsIO.IWorkbook = eng.Excel.Workbooks.Create({"Notes", "Stock"})
            wb.Version = Syncfusion.XlsIO.ExcelVersion.Excel2010
            Dim sh As Syncfusion.XlsIO.IWorksheet = wb.Worksheets(1)
            sh.Range(1, 1).Text = "Item"
            sh.Range(1, 2).Text = "Qty"
            sh.Range(2, 1).Text = "Bolt"
            sh.Range(2, 2).Text = "12"
            wb.SaveAs(Filename)
            ' The workbook is closed before the engine is disposed.
            wb.Close()
        End Using
        Try
            Using frm As New DataManager
                Dim Seen As List(Of String) = Building(Sub() ClickItem(frm.biNewSheet),
                    New dbConnection(DataSourceTypeEnum.MSExcel, Filename) With {.SqlSelect = "Stock"})

                Assert.Equal({"Data Source to Load"}, Seen)
                Assert.Equal("Sheet2", frm.tabMain.SelectedTab.Text)
                Dim grd As DataGrid = SelectedGrid(frm)
                ' Two rows are the caption row plus the single data row.
                Assert.Equal(2, grd.grdData.Rows.Count)
                Assert.Equal("Qty", grd.grdData.Cols(2).Caption)
                Assert.Equal("Bolt", grd.grdData.GetDataDisplay(1, 1))
                Assert.Equal(DataSourceTypeEnum.MSExcel, grd.DataSheet.DataSource.DataSourceType)
                Assert.Equal("Stock", grd.DataSheet.DataSource.SqlSelect)
            End Using
        Finally
            File.Delete(Filename)
        End Try
    End Sub

    <Fact>
    Public Sub NewSheet_FromXml_TakesTheFirstFreeSheetNumber()
        ' Two tabs, one already named "Sheet3": numbering starts at Sheet3 and skips it.
        Dim Filename As String = WriteXmlFile("Sheet", People("People", {"Ann", 31}), People("Sheet3"))
        Try
            Using frm As New DataManager
                OpenXmlProject(frm, Filename)
                Dim Seen As List(Of String) = Building(Sub() ClickItem(frm.biNewSheet),
                    New dbConnection(DataSourceTypeEnum.DataTable, Filename) With {.SqlSelect = "People"})

                Assert.Equal({"Data Source to Load"}, Seen)
                ' The new sheet goes last in the strip, after the two tabs read from the file.
                Assert.Equal({"People", "Sheet3", "Sheet4"}, frm.tabMain.Tabs.Cast(Of BaseItem).Select(Function(t) t.Text))
                Assert.Equal("Sheet4", frm.tabMain.SelectedTab.Text)
                Dim grd As DataGrid = SelectedGrid(frm)
                Assert.Equal("Ann", grd.grdData.GetDataDisplay(1, 1))
                ' The age comes back as the number 31, not as text.
                Assert.Equal(31, grd.grdData.GetUserData(1, 2))
            End Using
        Finally
            File.Delete(Filename)
        End Try
    End Sub

#End Region

#Region " Copy and remove "

    <Fact>
    Public Sub CopySheet_CopiesSettingsUnloadedAndOpensSettings()
        Dim Filename As String = WriteXmlFile("Sheet", People("People", {"Ann", 31}))
        Try
            Using frm As New DataManager
                OpenXmlProject(frm, Filename)
                ' The original's mapping and null text are changed first, so the copy can be shown
                ' to carry them over.
                Dim Original As DataSheet = SelectedGrid(frm).DataSheet
                Original.Mappings(0).TargetName = "full_name"
                Original.NullDisplayText = "-"

                ' Copying names the new sheet after the original with the first free number in
                ' brackets, and selects it.
                ClickItem(frm.biCopySheet)
                Assert.Equal("People (2)", frm.tabMain.SelectedTab.Text)
                Dim grd As DataGrid = SelectedGrid(frm)
                ' Not loaded: only the caption row and header column.
                Assert.Equal(1, grd.grdData.Rows.Count)
                Assert.Equal(1, grd.grdData.Cols.Count)
                Assert.Equal("-", grd.DataSheet.NullDisplayText)
                Assert.Equal("People", grd.DataSheet.DataSource.SqlSelect)
                ' The copy has its own source object, so changing the copy's source leaves the
                ' original's alone.
                Assert.NotSame(Original.DataSource, grd.DataSheet.DataSource)
                Assert.Equal("full_name", grd.DataSheet.Mappings(0).TargetName)
                ' The same holds for each mapping: the copy gets new objects with the same values.
                Assert.NotSame(Original.Mappings(0), grd.DataSheet.Mappings(0))

                ' The copy's settings are open; OK keeps them.
                Dim Settings As ManageDataSheet = OpenSettings()
                Assert.Equal("People (2)", Settings.txtSheetName.Text)
                ' OK closes the dialog. The mapping count stays at two, so saving the unchanged
                ' dialog neither drops nor adds mappings.
                Settings.btnOk.PerformClick()
                Assert.Empty(Application.OpenForms.OfType(Of ManageDataSheet))
                Assert.Equal(2, grd.DataSheet.Mappings.Count)

                ' A second copy of the original takes the next free number.
                frm.tabMain.SelectedTab = CType(frm.tabMain.Tabs(0), SuperTabItem)
                ClickItem(frm.biCopySheet)
                ' "(2)" is taken, so the next copy gets "(3)".
                Assert.Equal("People (3)", frm.tabMain.SelectedTab.Text)
                ' Cancel closes this dialog, so it does not stay open past the end of the test.
                OpenSettings().btnCancel.PerformClick()
            End Using
        Finally
            File.Delete(Filename)
        End Try
    End Sub

    <Fact>
    Public Sub RemoveSheet_AsksFirstAndKeepsTheLastSheet()
        Dim Filename As String = WriteXmlFile("Sheet", People("People", {"Ann", 31}), People("Staff"))
        Try
            Using frm As New DataManager
                OpenXmlProject(frm, Filename)
                ' The second tab, Staff, is selected, because Remove works on the selected tab.
                frm.tabMain.SelectedTab = CType(frm.tabMain.Tabs(1), SuperTabItem)

                ' No keeps the sheet, so the question comes before any change is made.
                Assert.Equal({"Remove Sheet"}, Answering(Sub() ClickItem(frm.biRemoveSheet), "No"))
                Assert.Equal(2, frm.tabMain.Tabs.Count)

                ' Yes removes Staff, and the remaining People tab becomes selected.
                Assert.Equal({"Remove Sheet"}, Answering(Sub() ClickItem(frm.biRemoveSheet), "Yes"))
                Assert.Equal(1, frm.tabMain.Tabs.Count)
                Assert.Equal("People", frm.tabMain.SelectedTab.Text)

                ' The last sheet: no question, nothing removed.
                Assert.Empty(Answering(Sub() ClickItem(frm.biRemoveSheet), "Yes"))
                ' The only sheet left is still People; nothing has replaced it.
                Assert.Equal("People", frm.tabMain.Tabs(0).Text)
            End Using
        Finally
            File.Delete(Filename)
        End Try
    End Sub

    <Fact>
    Public Sub ClosingTheLastTab_LeavesANewEmptySheet1()
        Dim Filename As String = WriteXmlFile("Sheet", People("People", {"Ann", 31}))
        Try
            Using frm As New DataManager
                OpenXmlProject(frm, Filename)
                frm.Show()
                ' The tab strip's close box is found by its name inside the strip's button panel.
                ' Single fails if that layout changes.
                Dim CloseBox As Button = frm.tabMain.Controls.OfType(Of FlowLayoutPanel).Single.Controls.OfType(Of Button).Single(Function(b) b.Name = "CloseBox")
                CloseBox.PerformClick()

                ' Closing the only tab leaves a new, unloaded Sheet1 instead of an empty strip.
                Assert.Equal(1, frm.tabMain.Tabs.Count)
                Assert.Equal("Sheet1", frm.tabMain.SelectedTab.Text)
                Dim grd As DataGrid = SelectedGrid(frm)
                Assert.Equal("Sheet1", grd.DataSheet.SheetName)
                Assert.Equal(1, grd.grdData.Rows.Count)
                Assert.Equal(1, grd.grdData.Cols.Count)
            End Using
        Finally
            File.Delete(Filename)
        End Try
    End Sub

#End Region

#Region " Settings "

    <Fact>
    Public Sub SheetSettings_AppliesEditsAndReloadsFromTheNewSource()
        Dim Filename As String = WriteXmlFile("Sheet", People("People", {"Ann", 31}))
        ' The new source has a different table, Crew, whose first row has a null age. That lets
        ' the reload and the new null text be checked together.
        Dim NewSource As String = WriteXmlFile("Sheet", People("Crew", {"Cy", Nothing}, {"Di", 25}))
        Try
            Using frm As New DataManager
                OpenXmlProject(frm, Filename)
                ClickItem(frm.biSheetSettings)
                Dim Settings As ManageDataSheet = OpenSettings()
                Assert.Equal("People", Settings.txtSheetName.Text)
                ' The spaces around the name are trimmed when the settings are saved: the tab and
                ' sheet become "Staff".
                Settings.txtSheetName.Text = " Staff "
                Settings.txtNullDisplayText.Text = "(none)"
                Settings.txtSqlTableName.Text = "staff"
                Settings.txtPrimaryKeyColumn.Text = "Name"
                Settings.chkPkInserts.Checked = True
                ' Mapping grid rows are 1-based mappings: row 1 is the first mapping. Column 2
                ' holds the target name, column 4 the Null SQL and column 1 the source index.
                Settings.grdMappings.SetData(1, 2, "full_name")
                ' An emptied Null SQL cell, which the grid returns as Nothing, gives an empty NullSQL.
                Settings.grdMappings.SetData(2, 4, Nothing)
                ' The new source is set on the connection control. chkReloadData at 805 makes OK
                ' reread it.
                Settings.DbConnectionControl1.ConnectionString = NewSource
                Settings.DbConnectionControl1.RecordSource = "Crew"
                Settings.chkReloadData.Checked = True
                ' A source index that is not a number stops the save with its error; the dialog stays.
                Settings.grdMappings.SetData(1, 1, "=x")
                ' The error caption is seen and the dialog stays visible, so the value can be
                ' corrected without losing the other edits.
                Assert.Equal({"Error Saving Settings"}, Answering(Sub() Settings.btnOk.PerformClick(), "OK"))
                Assert.True(Settings.Visible)
                ' Putting back the source "Name" lets the second OK pass with no message.
                Settings.grdMappings.SetData(1, 1, "Name")
                Assert.Empty(Answering(Sub() Settings.btnOk.PerformClick(), "OK"))

                Assert.Empty(Application.OpenForms.OfType(Of ManageDataSheet))
                Assert.Equal("Staff", frm.tabMain.SelectedTab.Text)
                Dim grd As DataGrid = SelectedGrid(frm)
                Dim ds As DataSheet = grd.DataSheet
                Assert.Equal("Staff", ds.SheetName)
                Assert.Equal("(none)", ds.NullDisplayText)
                Assert.Equal("staff", ds.SqlTableName)
                Assert.Equal("Name", ds.SqlPrimaryKeyColumn)
                Assert.True(ds.SqlPrimaryKeyInsertable)
                Assert.Equal(NewSource, ds.DataSource.ConnectionString)
                Assert.Equal("Crew", ds.DataSource.SqlSelect)
                Assert.Equal(2, ds.Mappings.Count)
                Assert.Equal("full_name", ds.Mappings(0).TargetName)
                ' Quoting follows the new source's column types: the text name is quoted and the
                ' numeric age is not.
                Assert.True(ds.Mappings(0).UseQuotes)
                Assert.False(ds.Mappings(1).UseQuotes)
                Assert.Equal("", ds.Mappings(1).NullSQL)
                ' Reloaded from the new source, with the new null text.
                Assert.Equal(3, grd.grdData.Rows.Count)
                Assert.Equal("Cy", grd.grdData.GetDataDisplay(1, 1))
                Assert.Equal("(none)", grd.grdData.GetDataDisplay(1, 2))
                ' The underlying value is DBNull, so only the display uses "(none)".
                Assert.Equal(DBNull.Value, grd.grdData.GetUserData(1, 2))
            End Using
        Finally
            File.Delete(Filename)
            File.Delete(NewSource)
        End Try
    End Sub

    <Fact>
    Public Sub SheetSettings_ClearMappings_EmptiesThemOnOkOnly()
        Dim Filename As String = WriteXmlFile("Sheet", People("People", {"Ann", 31}))
        Try
            Using frm As New DataManager
                OpenXmlProject(frm, Filename)
                Dim grd As DataGrid = SelectedGrid(frm)

                ClickItem(frm.biSheetSettings)
                ' Clear Mappings changes only the dialog. The sheet still has both mappings until
                ' OK.
                OpenSettings().btnClearMappings.PerformClick()
                Assert.Equal(2, grd.DataSheet.Mappings.Count)
                OpenSettings().btnOk.PerformClick()

                ' OK applies the empty list, leaving the sheet with no mappings.
                Assert.Equal(0, grd.DataSheet.Mappings.Count)
                ' Without "Reload Data from Source Now" the grid keeps its data.
                Assert.Equal("Ann", grd.grdData.GetDataDisplay(1, 1))
            End Using
        Finally
            File.Delete(Filename)
        End Try
    End Sub

#End Region

#Region " Refresh and load "

    <Fact>
    Public Sub RefreshData_BothButtonsRereadTheSource()
        Dim Filename As String = WriteXmlFile("Sheet", People("People", {"Ann", 31}))
        Try
            Using frm As New DataManager
                OpenXmlProject(frm, Filename)
                Dim grd As DataGrid = SelectedGrid(frm)
                Dim Populations As Integer = 0
                ' Refresh finishes later, so the test counts Populated events and waits on the
                ' count instead of checking right after the click.
                AddHandler grd.Populated, Sub() Populations += 1

                ' The source file is rewritten in place with three rows while the sheet still
                ' points at it.
                SaveXml(Filename, People("People", {"Ann", 31}, {"Bob", 42}, {"Cy", 7}))
                ClickItem(frm.biRefreshData)
                Assert.True(WaitFor(Function() Populations = 1))
                ' Four rows are the caption row plus the three rows now in the file.
                Assert.Equal(4, grd.grdData.Rows.Count)
                Assert.Equal("Cy", grd.grdData.GetDataDisplay(3, 1))

                SaveXml(Filename, People("People", {"Di", 25}))
                ' The second Refresh button rereads the source in the same way, and raises the
                ' second Populated event.
                ClickItem(frm.biRefreshData2)
                Assert.True(WaitFor(Function() Populations = 2))
                ' Two rows are the caption row plus the single row now in the file, so the refresh
                ' replaces the data instead of adding to it.
                Assert.Equal(2, grd.grdData.Rows.Count)
                Assert.Equal("Di", grd.grdData.GetDataDisplay(1, 1))
            End Using
        Finally
            File.Delete(Filename)
        End Try
    End Sub

    <Fact>
    Public Sub RefreshData_FromAMissingSource_ShowsTheErrorAndKeepsTheGrid()
        Dim Filename As String = WriteXmlFile("Sheet", People("People", {"Ann", 31}))
        Using frm As New DataManager
            OpenXmlProject(frm, Filename)
            ' The source file is deleted after the open, so the refresh's read fails. No Finally
            ' block is needed because the file is already gone.
            File.Delete(Filename)
            Dim grd As DataGrid = SelectedGrid(frm)
            Dim Populations As Integer = 0
            AddHandler grd.Populated, Sub() Populations += 1

            Assert.Equal({"Error Reading from Source"}, Answering(Sub() ClickItem(frm.biRefreshData), "OK"))
            ' A failed read raises no Populated event, and the grid keeps its old data.
            Assert.Equal(0, Populations)
            Assert.Equal("Ann", grd.grdData.GetDataDisplay(1, 1))
        End Using
    End Sub

    <Fact>
    Public Sub LoadFrom_ShowsTheOtherSourceAndKeepsTheSettings()
        Dim Filename As String = WriteXmlFile("Sheet", People("People", {"Ann", 31}))
        Dim Other As String = WriteXmlFile("Sheet", People("Crew", {"Cy", 7}, {"Di", 25}))
        Try
            Using frm As New DataManager
                OpenXmlProject(frm, Filename)
                Dim grd As DataGrid = SelectedGrid(frm)

                ' Cancel loads nothing.
                Assert.Equal({"Data Source to Load"}, Building(Sub() ClickItem(frm.biLoadFrom), Nothing))
                ' Two rows are the caption row plus the original single row, so the cancelled
                ' build loaded nothing.
                Assert.Equal(2, grd.grdData.Rows.Count)

                Assert.Equal({"Data Source to Load"}, Building(Sub() ClickItem(frm.biLoadFrom),
                    New dbConnection(DataSourceTypeEnum.DataTable, Other) With {.SqlSelect = "Crew"}))
                ' The other source's two rows are shown, with the caption row, in place of the
                ' sheet's own data.
                Assert.Equal(3, grd.grdData.Rows.Count)
                Assert.Equal("Di", grd.grdData.GetDataDisplay(2, 1))
                ' The sheet's name and stored source are unchanged, so a later refresh reads the
                ' original People table again, not Crew.
                Assert.Equal("People", grd.DataSheet.SheetName)
                Assert.Equal(Filename, grd.DataSheet.DataSource.ConnectionString)
                Assert.Equal("People", grd.DataSheet.DataSource.SqlSelect)
            End Using
        Finally
            ' Both temporary source files are deleted.
            File.Delete(Filename)
            File.Delete(Other)
        End Try
    End Sub

#End Region

End Class
