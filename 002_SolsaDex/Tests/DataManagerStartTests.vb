Imports System.IO
Imports SolsaDex
Imports Xunit

''' <summary>
''' The start of the program: the main form as the application framework creates it, and a new
''' project read from an XML DataSet file.
''' </summary>
Public Class DataManagerStartTests

    <Fact>
    Public Sub Start_ShowsOneEmptySheet1()
        Using frm As New DataManager
            Assert.Equal(1, frm.tabMain.Tabs.Count)
            Assert.Equal("Sheet1", frm.tabMain.Tabs(0).Text)
            ' Assert.Same checks that the selected tab is the very same tab object as Tabs(0), not
            ' merely a tab with the same text.
            Assert.Same(frm.tabMain.Tabs(0), frm.tabMain.SelectedTab)

            Dim grd As DataGrid = GridOf(frm, 0)
            Assert.Equal("Sheet1", grd.DataSheet.SheetName)
            ' Only the caption row and the header column.
            Assert.Equal(1, grd.grdData.Rows.Count)
            Assert.Equal(1, grd.grdData.Cols.Count)
        End Using
    End Sub

    <Fact>
    Public Sub NewProjectFromXML_GivesOneTabPerTableWithItsData()
        ' The two tables are written to one XML DataSet file, and each becomes its own tab, in the
        ' order they were written.
        Dim tPeople As New DataTable("People")
        tPeople.Columns.Add("Name", GetType(String))
        tPeople.Columns.Add("Age", GetType(Integer))
        tPeople.Rows.Add("Ann", 31)
        tPeople.Rows.Add("Bob", 42)
        Dim tPlaces As New DataTable("Places")
        tPlaces.Columns.Add("City", GetType(String))
        tPlaces.Rows.Add("Oslo")

        Dim Filename As String = WriteXmlFile("Start", tPeople, tPlaces)
        Try
            Using frm As New DataManager
                OpenXmlProject(frm, Filename)

                Assert.Equal(2, frm.tabMain.Tabs.Count)
                Assert.Equal("People", frm.tabMain.Tabs(0).Text)
                Assert.Equal("Places", frm.tabMain.Tabs(1).Text)
                Assert.Same(frm.tabMain.Tabs(0), frm.tabMain.SelectedTab)

                Dim grd As DataGrid = GridOf(frm, 0)
                ' The counts include the caption row and the header column, so People's two rows
                ' and two columns give 3 and 3.
                Assert.Equal(3, grd.grdData.Rows.Count)
                Assert.Equal(3, grd.grdData.Cols.Count)
                Assert.Equal("Name", grd.grdData.Cols(1).Caption)
                Assert.Equal("Age", grd.grdData.Cols(2).Caption)
                ' Cells are addressed from 1, because row 0 and column 0 are the caption row and
                ' the header column.
                Assert.Equal("Ann", grd.grdData.GetDataDisplay(1, 1))
                Assert.Equal("42", grd.grdData.GetDataDisplay(2, 2))
                ' GetUserData gives the typed Integer 42, while GetDataDisplay gives its text
                ' "42".
                Assert.Equal(42, grd.grdData.GetUserData(2, 2))
                ' The sheet keeps its source as a DataTable-type connection to the file, with the
                ' table name in SqlSelect, the same shape the Add Data prompt is given for XML
                ' files.
                Assert.Equal(BrareNex.Libraries.DataSourceTypeEnum.DataTable, grd.DataSheet.DataSource.DataSourceType)
                Assert.Equal("People", grd.DataSheet.DataSource.SqlSelect)

                Dim grd2 As DataGrid = GridOf(frm, 1)
                ' Places has one data row, which the caption row brings to 2.
                Assert.Equal(2, grd2.grdData.Rows.Count)
                Assert.Equal("Oslo", grd2.grdData.GetDataDisplay(1, 1))
            End Using
        Finally
            File.Delete(Filename)
        End Try
    End Sub

End Class
