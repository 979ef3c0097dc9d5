Imports System.IO
Imports DevComponents.DotNetBar
Imports SolsaDex
Imports Xunit

''' <summary>
''' The Editing tab: Find, Replace and Replace All on the selected sheet, in the column picked in
''' the column list or in all columns (""), and the find boxes following the selected tab.
''' </summary>
Public Class EditingTests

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
            Search(frm, frm.biFind, "o", "Name")
            Assert.Equal({2, 1}, Cursor(grd))
            Search(frm, frm.biFind, "o", "Name")
            Assert.Equal({3, 1}, Cursor(grd))
            Search(frm, frm.biFind, "o", "Name")
            Assert.Equal({2, 1}, Cursor(grd))

            ' In all columns too it wraps to the top, here from row 2.
            Search(frm, frm.biFind, "ann", "")
            Assert.Equal({1, 1}, Cursor(grd))

            ' In all columns it goes on right of the cursor, then through the next rows.
            Search(frm, frm.biFind, "3", "")
            Assert.Equal({1, 2}, Cursor(grd))
            Search(frm, frm.biFind, "2", "")
            Assert.Equal({2, 2}, Cursor(grd))

            ' A column that is not in the grid is reported, and the cursor stays.
            Assert.Equal({"Invalid Column"}, Answering(Sub() Search(frm, frm.biFind, "b", "Country"), "OK"))
            Assert.Equal({2, 2}, Cursor(grd))
        End Using
    End Sub

    <Fact>
    Public Sub ReplaceAndReplaceAll_ChangeTheCellsAndWhatTheSheetExports()
        Using frm As New DataManager
            Dim grd As DataGrid = SelectedGrid(frm)
            grd.ReloadFromSource(People("People", {"Ann", 31}, {"Bob", 42}, {"Cleo", Nothing}))

            ' Replace changes the next hit below the cursor only, ignoring case as the search does.
            Search(frm, frm.biReplace, "O", "Name", "0")
            Assert.Equal({2, 1}, Cursor(grd))
            Assert.Equal({"Ann", "B0b", "Cleo"}, {1, 2, 3}.Select(Function(r) grd.grdData.GetDataDisplay(r, 1)))

            ' Replace All changes every hit in every row.
            Search(frm, frm.biReplaceAll, "2", "", "3")
            Assert.Equal({"31", "43"}, {1, 2}.Select(Function(r) grd.grdData.GetDataDisplay(r, 2)))
            Assert.Equal({2, 2}, Cursor(grd))

            ' With an empty search box neither changes a cell nor moves the cursor.
            Search(frm, frm.biReplace, "", "", "XX")
            Search(frm, frm.biReplaceAll, "", "", "XX")
            Assert.Equal({2, 2}, Cursor(grd))

            ' The text export writes the cells' values, so it has the replacements too, and the null
            ' age stays empty.
            Assert.Equal({"Name,Age", "Ann,31", "B0b,43", "Cleo,", ""}, grd.GenerateCsv(","))
        End Using
    End Sub

    <Fact>
    Public Sub SelectingATab_ShowsThatSheetsColumnsAndLastSearch()
        Dim tPlaces As New DataTable("Places")
        tPlaces.Columns.Add("Country", GetType(String))
        tPlaces.Rows.Add("Norway")
        Dim Filename As String = WriteXmlFile("Editing", People("People", {"Ann", 31}), tPlaces)
        Try
            Using frm As New DataManager
                OpenXmlProject(frm, Filename)
                ' The list offers "" (all columns) and the selected sheet's columns.
                Assert.Equal({"", "Name", "Age"}, frm.cboColumnName.Items.Cast(Of String))
                Search(frm, frm.biFind, "ann", "Name", "Anna")

                frm.tabMain.SelectedTab = CType(frm.tabMain.Tabs(1), SuperTabItem)
                Assert.Equal({"", "Country"}, frm.cboColumnName.Items.Cast(Of String))
                Assert.Equal({"", "", ""}, {frm.txtSearch.Text, frm.cboColumnName.Text, frm.txtReplace.Text})

                frm.tabMain.SelectedTab = CType(frm.tabMain.Tabs(0), SuperTabItem)
                Assert.Equal({"", "Name", "Age"}, frm.cboColumnName.Items.Cast(Of String))
                Assert.Equal({"ann", "Name", "Anna"}, {frm.txtSearch.Text, frm.cboColumnName.Text, frm.txtReplace.Text})
            End Using
        Finally
            File.Delete(Filename)
        End Try
    End Sub

End Class
