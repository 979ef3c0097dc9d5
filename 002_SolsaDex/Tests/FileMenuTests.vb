Imports System.IO
Imports BrareNex.Libraries
Imports DevComponents.DotNetBar
Imports SolsaDex
Imports Syncfusion.XlsIO
Imports Xunit

''' <summary>
''' The File menu and the quick access toolbar of the main window: new projects (blank, from an Excel
''' workbook), open and save a project, export all sheets to Excel and XML, About and Close.
''' </summary>
Public Class FileMenuTests

    ''' <summary>
    ''' Returns the tab captions in strip order, so the whole-array assertions check both the sheet
    ''' names and their order.
    ''' </summary>
    Private Shared Function TabTexts(ByVal frm As DataManager) As String()
        Return frm.tabMain.Tabs.Cast(Of BaseItem).Select(Function(t) t.Text).ToArray
    End Function

    ''' <summary>A project with the sheets People (Name, Age; Bob's age is null) and Places (City).</summary>
    Private Shared Function TwoSheetProject() As DataManager
        Dim frm As New DataManager
        ' Starts from the private NewProject with False, which leaves no tab: the tests that use
        ' this helper expect exactly People and Places afterwards.
        CallPrivate(frm, "NewProject", False)
        Dim tPeople As New DataTable("People")
        tPeople.Columns.Add("Name", GetType(String))
        tPeople.Columns.Add("Age", GetType(Integer))
        tPeople.Rows.Add("Ann", 31)
        ' DBNull.Value gives the second person a null age, so the export tests can check how a
        ' null cell is written.
        tPeople.Rows.Add("Bob", DBNull.Value)
        Dim tPlaces As New DataTable("Places")
        tPlaces.Columns.Add("City", GetType(String))
        tPlaces.Rows.Add("Oslo")
        For Each tbl As DataTable In {tPeople, tPlaces}
            ' Each table becomes its own tab named after the table, with the table passed as the
            ' sheet's data. The flag that is True only for People treats the first table
            ' differently from the second.
            CallPrivate(frm, "NewTab", New DataSheet With {.SheetName = tbl.TableName}, True, tbl Is tPeople, tbl)
        Next
        Return frm
    End Function

    ''' <summary>A workbook with the worksheets People (Name, Age; Bob's age is blank) and Places (City).</summary>
    Private Shared Sub WriteWorkbook(ByVal Filename As String)
        ' The Using block disposes the engine only after SaveAs below has written the file.
        Using eng As New ExcelEngine
            ' Create with a name array makes one worksheet per name, in this order, which the
            ' from-Excel test expects as its tab order.
            Dim wb As IWorkbook = eng.Excel.Workbooks.Create({"People", "Places"})
            wb.Version = ExcelVersion.Excel2010
            ' Row 0 holds the headers. Nothing marks the Age cell that is left unwritten, so the
            ' workbook has a truly blank cell rather than an empty string.
            Dim Cells(,) As String = {{"Name", "Age"}, {"Ann", "31"}, {"Bob", Nothing}}
            For r As Integer = 0 To 2
                For c As Integer = 0 To 1
                    ' Worksheet ranges are 1-based. For example, Cells(1, 1), "31", lands in row
                    ' 2, column 2 (B2).
                    If Cells(r, c) IsNot Nothing Then wb.Worksheets(0).Range(r + 1, c + 1).Text = Cells(r, c)
                Next
            Next
            wb.Worksheets(1).Range(1, 1).Text = "City"
            wb.Worksheets(1).Range(2, 1).Text = "Oslo"
            wb.SaveAs(Filename)
        End Using
    End Sub

    <Fact>
    Public Sub NewBlankProject_LeavesOneEmptySheet1()
        Using frm As DataManager = TwoSheetProject()
            ' Starting from the two-sheet project shows that New Blank throws away the existing
            ' tabs instead of adding to them.
            ClickItem(frm.biNew_Blank)

            Assert.Equal({"Sheet1"}, TabTexts(frm))
            Assert.Same(frm.tabMain.Tabs(0), frm.tabMain.SelectedTab)
            Dim grd As DataGrid = GridOf(frm, 0)
            Assert.Equal("Sheet1", grd.DataSheet.SheetName)
            ' One row and one column are only the caption row and the header column, so the new
            ' sheet holds no data.
            Assert.Equal(1, grd.grdData.Rows.Count)
            Assert.Equal(1, grd.grdData.Cols.Count)
        End Using
    End Sub

    <Fact>
    Public Sub NewProjectFromExcel_GivesOneTabPerWorksheet()
        ' TempName gives a fresh path, and the Finally block deletes it even when an assertion
        ' fails.
        Dim Filename As String = TempName("File", ".xlsx")
        WriteWorkbook(Filename)
        Try
            Using frm As New DataManager
                ' The private method is called directly with the path, so no open-file dialog has
                ' to be answered.
                CallPrivate(frm, "NewProject_FromExcel", Filename)

                Assert.Equal({"People", "Places"}, TabTexts(frm))
                Assert.Same(frm.tabMain.Tabs(0), frm.tabMain.SelectedTab)
                Dim grd As DataGrid = GridOf(frm, 0)
                ' Three rows are the caption row plus two data rows, and three columns are the
                ' header column plus Name and Age. So data cell (1, 2) is the first person's age.
                Assert.Equal(3, grd.grdData.Rows.Count)
                Assert.Equal(3, grd.grdData.Cols.Count)
                Assert.Equal("Name", grd.grdData.Cols(1).Caption)
                Assert.Equal("Age", grd.grdData.Cols(2).Caption)
                Assert.Equal("31", grd.grdData.GetDataDisplay(1, 2))
                ' The blank workbook cell reads as null and shows the sheet's null display text,
                ' which is "<null>" here because nothing has changed it.
                Assert.Equal("<null>", grd.grdData.GetDataDisplay(2, 2))
                Assert.Equal(DataSourceTypeEnum.MSExcel, grd.DataSheet.DataSource.DataSourceType)
                ' The sheet records the workbook path as its connection string and the worksheet
                ' name as its select, which is what lets a later reopen or refresh read the same
                ' worksheet again.
                Assert.Equal(Filename, grd.DataSheet.DataSource.ConnectionString)
                Assert.Equal("People", grd.DataSheet.DataSource.SqlSelect)
                ' One mapping per source column, in source order.
                Assert.Equal({"Name", "Age"}, grd.DataSheet.Mappings.Select(Function(m) m.SourceName).ToArray)

                ' The second worksheet gets its own tab with its own source select.
                Dim grd2 As DataGrid = GridOf(frm, 1)
                Assert.Equal("Oslo", grd2.grdData.GetDataDisplay(1, 1))
                Assert.Equal("Places", grd2.DataSheet.DataSource.SqlSelect)
            End Using
        Finally
            File.Delete(Filename)
        End Try
    End Sub

    <Fact>
    Public Sub SaveThenOpenProject_BringsBackSheetsSettingsMappingsAndData()
        Dim Workbook As String = TempName("File", ".xlsx")
        Dim Project As String = TempName("File", ".prdmp")
        WriteWorkbook(Workbook)
        Try
            Using frm As New DataManager
                CallPrivate(frm, "NewProject_FromExcel", Workbook)
                With GridOf(frm, 0).DataSheet
                    .NullDisplayText = "(none)"
                    .SqlTableName = "tblPeople"
                    .SqlPrimaryKeyColumn = "Name"
                    .SqlPrimaryKeyInsertable = True
                    .Mappings(1).TargetName = "age_years"
                    .Mappings(1).UseQuotes = False
                    .Mappings(1).NullSQL = "0"
                End With
                ' SavingAs gives the project path to the save dialog. The empty result means no
                ' message followed the save.
                Assert.Empty(SavingAs(Project, Sub() ClickItem(frm.biSaveProject)))
            End Using
            ' A DataSet file with its schema.
            Assert.Contains("<xs:schema", File.ReadAllText(Project))

            ' A second, new form, so everything checked below can only have come from the saved
            ' file.
            Using frm As New DataManager
                ' Opening the project asks once whether to populate the grids. Yes rereads the
                ' workbook, which is why the workbook is deleted only in the Finally block.
                Assert.Equal({"Populate Grids"}, Answering(Sub() CallPrivate(frm, "OpenProject", Project), "Yes"))

                Assert.Equal({"People", "Places"}, TabTexts(frm))
                Assert.Same(frm.tabMain.Tabs(0), frm.tabMain.SelectedTab)
                Dim grd As DataGrid = GridOf(frm, 0)
                With grd.DataSheet
                    Assert.Equal("(none)", .NullDisplayText)
                    Assert.Equal("tblPeople", .SqlTableName)
                    Assert.Equal("Name", .SqlPrimaryKeyColumn)
                    Assert.True(.SqlPrimaryKeyInsertable)
                    Assert.Equal(DataSourceTypeEnum.MSExcel, .DataSource.DataSourceType)
                    Assert.Equal(Workbook, .DataSource.ConnectionString)
                    Assert.Equal("People", .DataSource.SqlSelect)
                    ' The saved mappings are kept as edited; the reload adds none.
                    Assert.Equal({"Name", "Age"}, .Mappings.Select(Function(m) m.SourceName).ToArray)
                    Assert.Equal("age_years", .Mappings(1).TargetName)
                    Assert.False(.Mappings(1).UseQuotes)
                    Assert.Equal("0", .Mappings(1).NullSQL)
                End With
                ' Populated from the workbook, with the saved null text.
                Assert.Equal("Ann", grd.grdData.GetDataDisplay(1, 1))
                ' The null age now shows the saved "(none)" instead of the default "<null>".
                Assert.Equal("(none)", grd.grdData.GetDataDisplay(2, 2))
                Assert.Equal("Oslo", GridOf(frm, 1).grdData.GetDataDisplay(1, 1))
            End Using
        Finally
            ' Both temporary files are removed whatever the outcome. The project refers to the
            ' workbook only by its path.
            File.Delete(Workbook)
            File.Delete(Project)
        End Try
    End Sub

    <Fact>
    Public Sub OpenProject_NoOpensSettingsOnly_CancelKeepsTheProject()
        Dim Project As String = TempName("File", ".prdmp")
        ' The project is built straight from ProjectFile, with a sheet whose workbook path does
        ' not exist.
        Dim pf As New ProjectFile
        pf.Add(New DataSheet With {.SheetName = "People", .SqlTableName = "tblPeople",
                                   .DataSource = New dbConnection(DataSourceTypeEnum.MSExcel, "missing.xlsx") With {.SqlSelect = "People"}})
        pf.SaveTo(Project)
        Try
            Using frm As New DataManager
                ' Cancel leaves the new form's default Sheet1 in place.
                Answering(Sub() CallPrivate(frm, "OpenProject", Project), "Cancel")
                Assert.Equal({"Sheet1"}, TabTexts(frm))

                ' No reads nothing, so the missing workbook gives no error.
                Assert.Equal({"Populate Grids"}, Answering(Sub() CallPrivate(frm, "OpenProject", Project), "No"))
                ' No still opens the sheet's settings, so the tab and its source are there, while
                ' the 1-by-1 grid at 170 and 171 shows that no data was read.
                Assert.Equal({"People"}, TabTexts(frm))
                Dim grd As DataGrid = GridOf(frm, 0)
                Assert.Equal("tblPeople", grd.DataSheet.SqlTableName)
                Assert.Equal("missing.xlsx", grd.DataSheet.DataSource.ConnectionString)
                Assert.Equal(1, grd.grdData.Rows.Count)
                Assert.Equal(1, grd.grdData.Cols.Count)

                ' A project without a sheet leaves one empty Sheet1.
                Call New ProjectFile().SaveTo(Project)
                Assert.Equal({"Populate Grids"}, Answering(Sub() CallPrivate(frm, "OpenProject", Project), "Yes"))
                Assert.Equal({"Sheet1"}, TabTexts(frm))
                Assert.Equal(1, GridOf(frm, 0).grdData.Cols.Count)
            End Using
        Finally
            File.Delete(Project)
        End Try
    End Sub

    <Fact>
    Public Sub UnreadableFile_ShowsAnErrorAndKeepsTheOpenProject()
        ' Each file has an extension that suits its loader but holds plain text, so each load
        ' fails while reading the content.
        Dim Files As String() = {TempName("File", ".xlsx"), TempName("File", ".xml"), TempName("File", ".prdmp")}
        For Each f As String In Files
            File.WriteAllText(f, "not a workbook, dataset or project")
        Next
        Try
            Using frm As DataManager = TwoSheetProject()
                ' The XML loader fails with the same caption as the Excel loader.
                Assert.Equal({"Error Loading Data"}, Answering(Sub() CallPrivate(frm, "NewProject_FromExcel", Files(0)), "OK"))
                Assert.Equal({"Error Loading Data"}, Answering(Sub() CallPrivate(frm, "NewProject_FromXML", Files(1)), "OK"))
                ' OpenProject first asks the populate question and only then fails. The answers
                ' Yes and OK are used in that order.
                Assert.Equal({"Populate Grids", "Error Opening Project"}, Answering(Sub() CallPrivate(frm, "OpenProject", Files(2)), "Yes", "OK"))

                ' After all three failures the two-sheet project and its data are unchanged.
                Assert.Equal({"People", "Places"}, TabTexts(frm))
                Assert.Equal("Ann", GridOf(frm, 0).grdData.GetDataDisplay(1, 1))
            End Using
        Finally
            For Each f As String In Files
                File.Delete(f)
            Next
        End Try
    End Sub

    ''' <summary>
    ''' Runs once per extension. The Signature is the file's first two bytes in BitConverter's
    ''' dash-separated hex form.
    ''' </summary>
    <Theory>
    <InlineData(".xlsx", "50-4B")>
    <InlineData(".xls", "D0-CF")>
    Public Sub ExportAllSheetsToExcel_WritesOneWorksheetPerTab(ByVal Extension As String, ByVal Signature As String)
        Dim Filename As String = TempName("File", Extension)
        Try
            Using frm As DataManager = TwoSheetProject()
                ' The export writes both tabs into the one file named in the save dialog. The
                ' "Save Complete" prompt that follows is answered No.
                Assert.Equal({"Save Complete"}, SavingAs(Filename, Sub() ClickItem(frm.biProjectExportExcel), "No"))
            End Using

            ' .xlsx is a zip package, .xls an OLE compound file.
            Assert.Equal(Signature, BitConverter.ToString(File.ReadAllBytes(Filename), 0, 2))
            Using eng As New ExcelEngine
                ' The workbook is opened back with the same library to read what was written.
                Dim wb As IWorkbook = eng.Excel.Workbooks.Open(Filename, ExcelVersion.Excel2010)
                Assert.Equal(2, wb.Worksheets.Count)
                Assert.Equal("People", wb.Worksheets(0).Name)
                Assert.Equal("Places", wb.Worksheets(1).Name)
                ' With ColumnNames, the first used row becomes the DataTable's column names and
                ' the later rows become data.
                Dim tPeople As DataTable = wb.Worksheets(0).ExportDataTable(wb.Worksheets(0).UsedRange, ExcelExportDataTableOptions.ColumnNames)
                Assert.Equal({"Name", "Age"}, tPeople.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray)
                ' Both values come back as strings, so the age is compared as "31".
                Assert.Equal({"Ann", "31"}, tPeople.Rows(0).ItemArray)
                ' Only the name of the second row is checked; the export test for XML covers how
                ' its null age is written.
                Assert.Equal("Bob", tPeople.Rows(1)(0))
                Dim tPlaces As DataTable = wb.Worksheets(1).ExportDataTable(wb.Worksheets(1).UsedRange, ExcelExportDataTableOptions.ColumnNames)
                Assert.Equal("City", tPlaces.Columns(0).ColumnName)
                Assert.Equal("Oslo", tPlaces.Rows(0)(0))
            End Using
        Finally
            File.Delete(Filename)
        End Try
    End Sub

    <Fact>
    Public Sub ExportAllSheetsToXML_WritesOneTablePerTab()
        Dim Filename As String = TempName("File", ".xml")
        Try
            Using frm As DataManager = TwoSheetProject()
                ' A folder that is not there: the error is shown, and the window stays.
                Dim Missing As String = Path.Combine(TempName("NoSuchDir", ""), "out.xml")
                Assert.Equal({"Error Exporting Project"}, SavingAs(Missing, Sub() ClickItem(frm.biProjectExportXML), "OK"))
                ' The same button then works on a valid path, which shows the window stayed usable
                ' after the error.
                Assert.Equal({"Save Complete"}, SavingAs(Filename, Sub() ClickItem(frm.biProjectExportXML), "No"))
            End Using

            Dim ds As New DataSet
            ' ReadXml without a schema infers one table per repeated element and makes every
            ' column a string.
            ds.ReadXml(Filename)
            Assert.Equal({"People", "Places"}, ds.Tables.Cast(Of DataTable).Select(Function(t) t.TableName).ToArray)
            Dim tPeople As DataTable = ds.Tables("People")
            Assert.Equal(2, tPeople.Rows.Count)
            ' "31" is a string because of that inference, not because it was exported as text.
            Assert.Equal({"Ann", "31"}, tPeople.Rows(0).ItemArray)
            ' A null cell is left out, not written as its display text.
            Assert.Equal("Bob", tPeople.Rows(1)("Name"))
            ' The missing Age element reads back as DBNull.
            Assert.True(IsDBNull(tPeople.Rows(1)("Age")))
            Assert.Equal("Oslo", ds.Tables("Places").Rows(0)("City"))
        Finally
            File.Delete(Filename)
        End Try
    End Sub

    <Fact>
    Public Sub About_ShowsTheAboutBox()
        Using frm As New DataManager
            Dim Seen As List(Of String) = Answering(Sub() ClickItem(frm.biAbout), "OK")
            Assert.Single(Seen)
            ' Only the caption's start is fixed, because the rest of the About box caption is not
            ' set by this test.
            Assert.StartsWith("About ", Seen(0))
        End Using
    End Sub

    <Fact>
    Public Sub QuickAccessClose_ClosesTheWindow()
        ' The form is not in a Using block, because the close click itself disposes it.
        Dim frm As New DataManager
        Dim Closed As Boolean = False
        AddHandler frm.FormClosed, Sub() Closed = True
        ' The form is shown first, so clicking Close runs a real close that raises FormClosed and
        ' disposes the shown, non-modal form.
        frm.Show()
        ClickItem(frm.biClose)
        Assert.True(Closed)
        Assert.True(frm.IsDisposed)
    End Sub

End Class
