Imports System.IO
Imports DevComponents.DotNetBar
Imports SolsaDex
Imports Xunit

''' <summary>
''' The Editing tab: Find, Replace and Replace All on the selected sheet, in the column picked in
''' the column list or in all columns (""), and the find boxes following the selected tab.
''' </summary>
Public Class EditingTests

    Private Shared Function People() As DataTable
        Dim tbl As New DataTable("People")
        tbl.Columns.Add("Name", GetType(String))
        tbl.Columns.Add("City", GetType(String))
        tbl.Rows.Add("Ann", "Oslo")
        tbl.Rows.Add("Bob", "Bergen")
        tbl.Rows.Add("Cleo", "Oslo")
        Return tbl
    End Function

    ''' <summary>The selected sheet, filled with People as an import leaves it (cursor on row 1, column 1).</summary>
    Private Shared Function LoadedGrid(ByVal frm As DataManager) As DataGrid
        Dim grd As DataGrid = SelectedGrid(frm)
        grd.ReloadFromSource(People)
        Return grd
    End Function

    ''' <summary>Types the search (and replacement) and picks the column, then clicks the button.</summary>
    Private Shared Sub Search(ByVal frm As DataManager, ByVal Button As ButtonItem, ByVal Text As String, ByVal ColumnName As String, Optional ByVal ReplaceWith As String = "")
        frm.txtSearch.Text = Text
        frm.cboColumnName.Text = ColumnName
        frm.txtReplace.Text = ReplaceWith
        ClickItem(Button)
    End Sub

    Private Shared Function Cursor(ByVal grd As DataGrid) As Integer()
        Return {grd.grdData.Row, grd.grdData.Col}
    End Function

    <Fact>
    Public Sub Find_InOneColumnAndInAllColumns_MovesTheCursorToTheNextHit()
        Using frm As New DataManager
            Dim grd As DataGrid = LoadedGrid(frm)
            Assert.Equal({1, 1}, Cursor(grd))

            ' In a column the search starts on the next row, and wraps to the top when nothing is below.
            Search(frm, frm.biFind, "oslo", "City")
            Assert.Equal({3, 2}, Cursor(grd))
            Search(frm, frm.biFind, "oslo", "City")
            Assert.Equal({1, 2}, Cursor(grd))

            ' In all columns it goes on right of the cursor, then through the next rows.
            Search(frm, frm.biFind, "b", "")
            Assert.Equal({2, 1}, Cursor(grd))
            Search(frm, frm.biFind, "b", "")
            Assert.Equal({2, 2}, Cursor(grd))

            ' A column that is not in the grid is reported, and the cursor stays.
            Assert.Equal({"Invalid Column"}, Answering(Sub() Search(frm, frm.biFind, "b", "Country"), "OK"))
            Assert.Equal({2, 2}, Cursor(grd))
        End Using
    End Sub

    <Fact>
    Public Sub ReplaceAndReplaceAll_ChangeTheCellsAndWhatTheSheetExports()
        Using frm As New DataManager
            Dim grd As DataGrid = LoadedGrid(frm)

            ' Replace changes the next hit below the cursor only.
            Search(frm, frm.biReplace, "Oslo", "City", "Oslo S")
            Assert.Equal({3, 2}, Cursor(grd))
            Assert.Equal("Oslo", grd.grdData.GetDataDisplay(1, 2))
            Assert.Equal("Oslo S", grd.grdData.GetDataDisplay(3, 2))

            ' Replace All changes every hit in every column.
            Search(frm, frm.biReplaceAll, "e", "", "3")
            Assert.Equal({"Ann", "Bob", "Cl3o"}, {1, 2, 3}.Select(Function(r) grd.grdData.GetDataDisplay(r, 1)))
            Assert.Equal({"Oslo", "B3rg3n", "Oslo S"}, {1, 2, 3}.Select(Function(r) grd.grdData.GetDataDisplay(r, 2)))

            ' The text export writes the cells' values, so it has the replacements too.
            Assert.Equal({"Name,City", "Ann,Oslo", "Bob,B3rg3n", "Cl3o,Oslo S", ""}, grd.GenerateCsv(","))
        End Using
    End Sub

    <Fact>
    Public Sub SelectingATab_ShowsThatSheetsColumnsAndLastSearch()
        Dim tPlaces As New DataTable("Places")
        tPlaces.Columns.Add("Country", GetType(String))
        tPlaces.Rows.Add("Norway")
        Dim Filename As String = WriteXmlFile("Editing", People, tPlaces)
        Try
            Using frm As New DataManager
                OpenXmlProject(frm, Filename)
                ' The list offers "" (all columns) and the selected sheet's columns.
                Assert.Equal({"", "Name", "City"}, frm.cboColumnName.Items.Cast(Of String))
                Search(frm, frm.biFind, "bergen", "City", "Bergen S")

                frm.tabMain.SelectedTab = CType(frm.tabMain.Tabs(1), SuperTabItem)
                Assert.Equal({"", "Country"}, frm.cboColumnName.Items.Cast(Of String))
                Assert.Equal({"", "", ""}, {frm.txtSearch.Text, frm.cboColumnName.Text, frm.txtReplace.Text})

                frm.tabMain.SelectedTab = CType(frm.tabMain.Tabs(0), SuperTabItem)
                Assert.Equal({"", "Name", "City"}, frm.cboColumnName.Items.Cast(Of String))
                Assert.Equal({"bergen", "City", "Bergen S"}, {frm.txtSearch.Text, frm.cboColumnName.Text, frm.txtReplace.Text})
            End Using
        Finally
            File.Delete(Filename)
        End Try
    End Sub

End Class
