Imports System.Data.Odbc
Imports System.IO
Imports BrareNex.Libraries
Imports DevComponents.DotNetBar
Imports SolsaDex
Imports Xunit

''' <summary>
''' "Add Data" (ribbon Data group): the AddDataPrompt opened on the selected sheet appends rows,
''' adds missing columns, or updates the rows whose key matches.
''' </summary>
Public Class AddDataTests

    Private Shared Function People(ByVal Name As String) As DataTable
        Dim Tbl As New DataTable(Name)
        Tbl.Columns.Add("Id", GetType(Integer))
        Tbl.Columns.Add("Name", GetType(String))
        Tbl.Columns.Add("Age", GetType(Integer))
        Tbl.Rows.Add(1, "Ann", 31)
        Tbl.Rows.Add(2, "Bob", 42)
        Return Tbl
    End Function

    Private Shared Function Extra() As DataTable
        Dim Tbl As New DataTable("Extra")
        Tbl.Columns.Add("Id", GetType(Integer))
        Tbl.Columns.Add("Name", GetType(String))
        Tbl.Columns.Add("City", GetType(String))
        Tbl.Rows.Add(3, "Cy", "Oslo")
        Tbl.Rows.Add(4, "Dee", "Rome")
        Return Tbl
    End Function

    ''' <summary>Clicks the button; a message box it opens (an error, say) is answered and fails the test.</summary>
    Private Shared Sub Click(ByVal Btn As Button)
        Assert.Empty(Answering(Sub() Btn.PerformClick(), "OK"))
    End Sub

    Private Shared Function Column(ByVal grd As DataGrid, ByVal Col As Integer) As String()
        Return Enumerable.Range(1, grd.grdData.Rows.Count - 1).Select(Function(r) grd.grdData.GetDataDisplay(r, Col)).ToArray()
    End Function

    <Fact>
    Public Sub ImportNow_AppendsRowsToTheGridsColumns()
        Dim Filename As String = WriteXmlFile("AddData", People("People"), Extra())
        Try
            Using frm As New DataManager
                OpenXmlProject(frm, Filename)
                Dim grd As DataGrid = GridOf(frm, 0)
                Dim Prompt As AddDataPrompt = ClickOpening(Of AddDataPrompt)(frm.biAddData_Common)
                Try
                    Prompt.DbConnectionControl1.Connection = New dbConnection(DataSourceTypeEnum.DataTable, Filename) With {.SqlSelect = "Extra"}
                    ' The default merge option: "Ignore Missing Columns".
                    Click(Prompt.btnImportNow)

                    Assert.True(Prompt.Visible)
                    Assert.Equal(4, grd.grdData.Cols.Count)
                    Assert.Equal({"1", "2", "3", "4"}, Column(grd, 1))
                    Assert.Equal({"Ann", "Bob", "Cy", "Dee"}, Column(grd, 2))
                    Assert.Equal({"31", "42", "", ""}, Column(grd, 3))
                    Assert.Equal(3, grd.grdData.GetUserData(3, 1))
                Finally
                    CloseForm(Prompt)
                End Try
            End Using
        Finally
            File.Delete(Filename)
        End Try
    End Sub

    <Fact>
    Public Sub ImportAndClose_AddsMissingColumns()
        Dim Filename As String = WriteXmlFile("AddData", People("People"), Extra())
        Try
            Using frm As New DataManager
                OpenXmlProject(frm, Filename)
                Dim grd As DataGrid = GridOf(frm, 0)
                Dim Prompt As AddDataPrompt = ClickOpening(Of AddDataPrompt)(frm.biAddData_Common)
                Try
                    Prompt.DbConnectionControl1.Connection = New dbConnection(DataSourceTypeEnum.DataTable, Filename) With {.SqlSelect = "Extra"}
                    Prompt.cboMergeOption.SelectedIndex = 1
                    Assert.Equal("Add Missing Columns", Prompt.cboMergeOption.SelectedItem.Text)
                    Click(Prompt.btnOk)

                    Assert.True(Prompt.IsDisposed)
                    Assert.Equal(5, grd.grdData.Cols.Count)
                    Assert.Equal("City", grd.grdData.Cols(4).Caption)
                    Assert.Equal({"", "", "Oslo", "Rome"}, Column(grd, 4))
                    Assert.Equal({"Ann", "Bob", "Cy", "Dee"}, Column(grd, 2))
                    Assert.True(grd.DataSheet.Mappings.Contains("City"))
                Finally
                    CloseForm(Prompt)
                End Try
            End Using
        Finally
            File.Delete(Filename)
        End Try
    End Sub

    ''' <summary>
    ''' The start's empty Sheet1 offers no key column. Import still runs (it used to read the empty
    ''' key list, fail and do nothing).
    ''' </summary>
    <Fact>
    Public Sub ImportIntoSheetWithNoColumns_AddsTheData()
        Dim Filename As String = WriteXmlFile("AddData", Extra())
        Try
            Using frm As New DataManager
                Dim grd As DataGrid = GridOf(frm, 0)
                Dim Prompt As AddDataPrompt = ClickOpening(Of AddDataPrompt)(frm.biAddData_Common)
                Try
                    Assert.False(Prompt.chkCheckForDuplicates.Enabled)
                    Prompt.DbConnectionControl1.Connection = New dbConnection(DataSourceTypeEnum.DataTable, Filename) With {.SqlSelect = "Extra"}
                    Prompt.cboMergeOption.SelectedIndex = 1
                    Click(Prompt.btnOk)

                    Assert.True(Prompt.IsDisposed)
                    Assert.Equal({"Id", "Name", "City"}, {grd.grdData.Cols(1).Caption, grd.grdData.Cols(2).Caption, grd.grdData.Cols(3).Caption})
                    Assert.Equal({"Cy", "Dee"}, Column(grd, 2))
                Finally
                    CloseForm(Prompt)
                End Try
            End Using
        Finally
            File.Delete(Filename)
        End Try
    End Sub

    ''' <summary>
    ''' Keyed update from a PostgreSQL table whose rows are (2 Robert), (3 Cy), (3 Cyrus), into two
    ''' sheets holding (1 Ann), (2 Bob): the source key list comes from the combo's button.
    ''' </summary>
    <Fact>
    Public Sub UpdateRowsMatchedByKey_WithAndWithoutCheckForNewDuplicates()
        Dim Tablename As String = "solsadex_adddata_" & Guid.NewGuid().ToString("N")
        Dim Filename As String = WriteXmlFile("AddData", People("People"), People("People2"))
        Using cn As New OdbcConnection(PgConnection)
            cn.Open()
            Execute(cn, "CREATE TABLE " & Tablename & " (seq serial, id integer, name text)")
            For Each Row In {New Object() {2, "Robert"}, New Object() {3, "Cy"}, New Object() {3, "Cyrus"}}
                Execute(cn, "INSERT INTO " & Tablename & " (id, name) VALUES (?, ?)", Row)
            Next
        End Using
        Try
            Using frm As New DataManager
                OpenXmlProject(frm, Filename)
                For Ix As Integer = 0 To 1
                    frm.tabMain.SelectedTab = CType(frm.tabMain.Tabs(Ix), SuperTabItem)
                    Dim Prompt As AddDataPrompt = ClickOpening(Of AddDataPrompt)(frm.biAddData_Common)
                    Try
                        Prompt.DbConnectionControl1.Connection = New dbConnection(DataSourceTypeEnum.Sql, PgConnection) With {.SqlSelect = "SELECT id, name FROM " & Tablename & " ORDER BY seq"}
                        Prompt.chkCheckForDuplicates.Checked = True
                        Click(Prompt.cboSourcePK.Controls.OfType(Of Button)().Single())
                        Assert.Equal("id", Prompt.cboSourcePK.Text)
                        Assert.Equal("Id", Prompt.cboGridPK.SelectedItem.Text)
                        ' Only the second sheet also checks the rows it imports.
                        Prompt.chkCheckForDuplicatesNew.Checked = (Ix = 1)
                        Click(Prompt.btnOk)
                        Assert.True(Prompt.IsDisposed)
                    Finally
                        CloseForm(Prompt)
                    End Try
                Next

                Assert.Equal({"1", "2", "3", "3"}, Column(GridOf(frm, 0), 1))
                Assert.Equal({"Ann", "Robert", "Cy", "Cyrus"}, Column(GridOf(frm, 0), 2))
                Assert.Equal({"1", "2", "3"}, Column(GridOf(frm, 1), 1))
                Assert.Equal({"Ann", "Robert", "Cyrus"}, Column(GridOf(frm, 1), 2))
            End Using
        Finally
            File.Delete(Filename)
            DropTable(Tablename)
        End Try
    End Sub

    ''' <summary>Without a source, or with the key check on but no source key, Import &amp; Close says so and stays open.</summary>
    <Fact>
    Public Sub ImportAndClose_StaysOpen_WhenSourceOrSourceKeyIsMissing()
        Dim Filename As String = WriteXmlFile("AddData", People("People"), Extra())
        Try
            Using frm As New DataManager
                OpenXmlProject(frm, Filename)
                Dim grd As DataGrid = GridOf(frm, 0)
                Dim Prompt As AddDataPrompt = ClickOpening(Of AddDataPrompt)(frm.biAddData_Common)
                Try
                    Assert.Equal({"Invalid Option"}, Answering(Sub() Prompt.btnOk.PerformClick(), "OK"))
                    Assert.False(Prompt.IsDisposed)

                    Prompt.DbConnectionControl1.Connection = New dbConnection(DataSourceTypeEnum.DataTable, Filename) With {.SqlSelect = "Extra"}
                    Prompt.chkCheckForDuplicates.Checked = True
                    Assert.Equal({"Invalid Option"}, Answering(Sub() Prompt.btnOk.PerformClick(), "OK"))
                    Assert.False(Prompt.IsDisposed)
                    Assert.Equal(3, grd.grdData.Rows.Count)
                Finally
                    CloseForm(Prompt)
                End Try
            End Using
        Finally
            File.Delete(Filename)
        End Try
    End Sub

End Class
