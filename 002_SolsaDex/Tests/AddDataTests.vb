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

    ''' <summary>
    ''' Import Now with the default "Ignore Missing Columns" appends the rows in the grid's columns
    ''' and stays open. Generate SQL then takes the added rows' unset ages as null.
    ''' </summary>
    <Fact>
    Public Sub ImportNow_AppendsRowsToTheGridsColumns()
        Dim Filename As String = WriteXmlFile("AddData", People("People", {"Ann", 31}, {"Bob", 42}), Extra())
        Try
            Using frm As New DataManager
                OpenXmlProject(frm, Filename)
                Dim grd As DataGrid = GridOf(frm, 0)
                Dim Prompt As AddDataPrompt = ClickOpening(Of AddDataPrompt)(frm.biAddData_Common)
                Try
                    Prompt.DbConnectionControl1.Connection = New dbConnection(DataSourceTypeEnum.DataTable, Filename) With {.SqlSelect = "Extra"}
                    Click(Prompt.btnImportNow)

                    Assert.True(Prompt.Visible)
                    Assert.Equal(3, grd.grdData.Cols.Count)
                    Assert.Equal({"Ann", "Bob", "Cy", "Dee"}, Column(grd, 1))
                    Assert.Equal({"31", "42", "", ""}, Column(grd, 2))
                    Assert.Equal("Cy", grd.grdData.GetUserData(3, 1))
                Finally
                    CloseForm(Prompt)
                End Try

                ' The added rows' ages were never set: the SQL takes them as null.
                grd.DataSheet.Mappings(0).TargetName = "name"
                grd.DataSheet.Mappings(1).TargetName = "age"
                Dim gs As GenerateSQL = ClickOpening(Of GenerateSQL)(frm.biGenerateSQL)
                Try
                    gs.txtTablename.Text = "people"
                    Click(gs.btnDisplaySQL)
                    Assert.Equal("INSERT INTO people (name, age) VALUES ('Cy', NULL)", gs.txtSQL.Text.Split({vbCrLf}, StringSplitOptions.None)(2))
                Finally
                    CloseForm(gs)
                End Try
            End Using
        Finally
            File.Delete(Filename)
        End Try
    End Sub

    ''' <summary>
    ''' From the start's empty Sheet1, which offers no key column, Import &amp; Close with "Add
    ''' Missing Columns" adds the data and its columns (it used to read the empty key list, fail and
    ''' do nothing). A later source's new column is added after them, empty in the rows already there.
    ''' </summary>
    <Fact>
    Public Sub ImportAndClose_AddsMissingColumns()
        Dim Filename As String = WriteXmlFile("AddData", Extra(), People("People", {"Eve", 29}))
        Try
            Using frm As New DataManager
                Dim grd As DataGrid = GridOf(frm, 0)
                Dim Prompt As AddDataPrompt = ClickOpening(Of AddDataPrompt)(frm.biAddData_Common)
                Try
                    Assert.False(Prompt.chkCheckForDuplicates.Enabled)
                    Prompt.DbConnectionControl1.Connection = New dbConnection(DataSourceTypeEnum.DataTable, Filename) With {.SqlSelect = "Extra"}
                    Prompt.cboMergeOption.SelectedIndex = 1
                    Assert.Equal("Add Missing Columns", Prompt.cboMergeOption.SelectedItem.Text)
                    Click(Prompt.btnOk)
                    Assert.True(Prompt.IsDisposed)
                Finally
                    CloseForm(Prompt)
                End Try
                Assert.Equal({"Id", "Name", "City"}, {1, 2, 3}.Select(Function(c) grd.grdData.Cols(c).Caption))
                Assert.Equal({"Cy", "Dee"}, Column(grd, 2))

                Prompt = ClickOpening(Of AddDataPrompt)(frm.biAddData_Common)
                Try
                    Prompt.DbConnectionControl1.Connection = New dbConnection(DataSourceTypeEnum.DataTable, Filename) With {.SqlSelect = "People"}
                    Prompt.cboMergeOption.SelectedIndex = 1
                    Click(Prompt.btnOk)
                Finally
                    CloseForm(Prompt)
                End Try
                Assert.Equal(5, grd.grdData.Cols.Count)
                Assert.Equal("Age", grd.grdData.Cols(4).Caption)
                Assert.Equal({"", "", "29"}, Column(grd, 4))
                Assert.Equal({"Cy", "Dee", "Eve"}, Column(grd, 2))
                Assert.True(grd.DataSheet.Mappings.Contains("Age"))
            End Using
        Finally
            File.Delete(Filename)
        End Try
    End Sub

    ''' <summary>
    ''' Keyed update from a PostgreSQL table whose rows are (Bob 43), (Cy 7), (Cy 8), into two
    ''' sheets holding (Ann 31), (Bob 42): the source key list comes from the combo's button.
    ''' </summary>
    <Fact>
    Public Sub UpdateRowsMatchedByKey_WithAndWithoutCheckForNewDuplicates()
        Dim Tablename As String = "solsadex_adddata_" & Guid.NewGuid().ToString("N")
        Dim Filename As String = WriteXmlFile("AddData", People("People", {"Ann", 31}, {"Bob", 42}), People("People2", {"Ann", 31}, {"Bob", 42}))
        Using cn As New OdbcConnection(PgConnection)
            cn.Open()
            Execute(cn, "CREATE TABLE " & Tablename & " (seq serial, name text, age integer)")
            For Each Row In {New Object() {"Bob", 43}, New Object() {"Cy", 7}, New Object() {"Cy", 8}}
                Execute(cn, "INSERT INTO " & Tablename & " (name, age) VALUES (?, ?)", Row)
            Next
        End Using
        Try
            Using frm As New DataManager
                OpenXmlProject(frm, Filename)
                For Ix As Integer = 0 To 1
                    frm.tabMain.SelectedTab = CType(frm.tabMain.Tabs(Ix), SuperTabItem)
                    Dim Prompt As AddDataPrompt = ClickOpening(Of AddDataPrompt)(frm.biAddData_Common)
                    Try
                        Prompt.DbConnectionControl1.Connection = New dbConnection(DataSourceTypeEnum.Sql, PgConnection) With {.SqlSelect = "SELECT name, age FROM " & Tablename & " ORDER BY seq"}
                        Prompt.chkCheckForDuplicates.Checked = True
                        Click(Prompt.cboSourcePK.Controls.OfType(Of Button)().Single())
                        Assert.Equal("name", Prompt.cboSourcePK.Text)
                        Assert.Equal("Name", Prompt.cboGridPK.SelectedItem.Text)
                        ' Only the second sheet also checks the rows it imports.
                        Prompt.chkCheckForDuplicatesNew.Checked = (Ix = 1)
                        Click(Prompt.btnOk)
                        Assert.True(Prompt.IsDisposed)
                    Finally
                        CloseForm(Prompt)
                    End Try
                Next

                Assert.Equal({"Ann", "Bob", "Cy", "Cy"}, Column(GridOf(frm, 0), 1))
                Assert.Equal({"31", "43", "7", "8"}, Column(GridOf(frm, 0), 2))
                Assert.Equal({"Ann", "Bob", "Cy"}, Column(GridOf(frm, 1), 1))
                Assert.Equal({"31", "43", "8"}, Column(GridOf(frm, 1), 2))
            End Using
        Finally
            File.Delete(Filename)
            DropTable(Tablename)
        End Try
    End Sub

    ''' <summary>Without a source, or with the key check on but no source key, Import &amp; Close says so and stays open.</summary>
    <Fact>
    Public Sub ImportAndClose_StaysOpen_WhenSourceOrSourceKeyIsMissing()
        Dim Filename As String = WriteXmlFile("AddData", People("People", {"Ann", 31}, {"Bob", 42}), Extra())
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
