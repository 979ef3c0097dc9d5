Imports System.IO
Imports BrareNex.Libraries
Imports SolsaDex
Imports Xunit

''' <summary>
''' "SQL" (ribbon Data Sheets group): the GenerateSQL form builds INSERT or UPDATE statements from
''' the sheet's mapped columns, shows them below or saves them to a file.
''' </summary>
Public Class GenerateSqlTests

    ''' <summary>
    ''' Runs Test on a project read from an XML DataSet file whose sheet People holds (1 Ann 31),
    ''' (2 O'Brien null), (null Cy 25), (4 Dee 50), mapped to the columns id, [full name] and age,
    ''' with the GenerateSQL form opened by the ribbon button.
    ''' </summary>
    Private Shared Sub WithPeopleSql(ByVal Test As Action(Of DataGrid, GenerateSQL))
        Dim Tbl As New DataTable("People")
        Tbl.Columns.Add("Id", GetType(Integer))
        Tbl.Columns.Add("Name", GetType(String))
        Tbl.Columns.Add("Age", GetType(Integer))
        Tbl.Rows.Add(1, "Ann", 31)
        Tbl.Rows.Add(2, "O'Brien", DBNull.Value)
        Tbl.Rows.Add(DBNull.Value, "Cy", 25)
        Tbl.Rows.Add(4, "Dee", 50)
        Dim Filename As String = WriteXmlFile("Sql", Tbl)
        Try
            Using frm As New DataManager
                OpenXmlProject(frm, Filename)
                Dim grd As DataGrid = GridOf(frm, 0)
                grd.DataSheet.Mappings(0).TargetName = "id"
                grd.DataSheet.Mappings(1).TargetName = "full name"
                grd.DataSheet.Mappings(2).TargetName = "age"
                Test(grd, ClickOpening(Of GenerateSQL)(frm.biGenerateSQL))
            End Using
        Finally
            File.Delete(Filename)
        End Try
    End Sub

    <Fact>
    Public Sub DisplayBelow_ShowsInsertStatementsForEveryRow()
        WithPeopleSql(
            Sub(grd, gs)
                Try
                    gs.txtTablename.Text = "people"
                    gs.txtPrimaryColumn.Text = "id"
                    Assert.True(gs.radInsert.Checked)
                    Assert.Empty(Answering(Sub() gs.btnDisplaySQL.PerformClick(), "OK"))

                    ' The key is left out without "Insert PK"; text is quoted, names with spaces bracketed.
                    Assert.Equal(String.Join(vbCrLf, {
                        "INSERT INTO people ([full name], age) VALUES ('Ann', 31)",
                        "INSERT INTO people ([full name], age) VALUES ('O''Brien', NULL)",
                        "INSERT INTO people ([full name], age) VALUES ('Cy', 25)",
                        "INSERT INTO people ([full name], age) VALUES ('Dee', 50)",
                        ""}), gs.txtSQL.Text)

                    ' Close closes the form.
                    gs.btnClose.PerformClick()
                    Assert.True(gs.IsDisposed)
                Finally
                    CloseForm(gs)
                End Try
            End Sub)
    End Sub

    ''' <summary>
    ''' With rows 2 to 4 selected, Save to File writes the UPDATEs of rows 2 and 4 to the file named
    ''' in its dialog: row 3 has no key value.
    ''' </summary>
    <Fact>
    Public Sub SaveToFile_WritesUpdateStatementsOfTheSelection()
        Dim Filename As String = TempName("Sql", ".sql")
        Try
            WithPeopleSql(
                Sub(grd, gs)
                    Try
                        Dim View As DataGridView = grd.grdData.Controls.OfType(Of DataGridView)().Single()
                        grd.grdData.Row = 2
                        View.ClearSelection()
                        View.Rows(1).Cells(0).Selected = True
                        View.Rows(2).Cells(0).Selected = True
                        View.Rows(3).Cells(0).Selected = True

                        gs.txtTablename.Text = "people"
                        gs.txtPrimaryColumn.Text = "id"
                        gs.radUpdate.Checked = True
                        gs.chkSelectionOnly.Checked = True
                        Assert.False(gs.radInsert.Checked)

                        ' Nothing follows the save; an error box would be answered and seen.
                        Assert.Empty(SavingAs(Filename, Sub() gs.btnSaveSQL.PerformClick(), "OK"))
                    Finally
                        gs.Close()
                    End Try
                End Sub)

            Assert.Equal({
                "UPDATE people SET [full name] = 'O''Brien', age = NULL WHERE id = 2",
                "UPDATE people SET [full name] = 'Dee', age = 50 WHERE id = 4",
                ""}, File.ReadAllLines(Filename))
        Finally
            File.Delete(Filename)
        End Try
    End Sub

    ''' <summary>
    ''' Display Below asks first over 500 data rows (read from PostgreSQL by Refresh): 500 rows show
    ''' at once; with 501, Cancel shows nothing new, No shows every statement.
    ''' </summary>
    <Fact>
    Public Sub DisplayBelow_OverFiveHundredRows_AsksFirst()
        Using frm As New DataManager
            Dim grd As DataGrid = GridOf(frm, 0)
            Dim Load As Action(Of Integer) =
                Sub(Count)
                    grd.DataSheet.DataSource = New dbConnection(DataSourceTypeEnum.Sql, PgConnection) With {.SqlSelect = "SELECT g AS n FROM generate_series(1, " & Count & ") AS g"}
                    Assert.Empty(Answering(Sub() ClickItem(frm.biRefreshData), "OK"))
                    Assert.Equal(Count + 1, grd.grdData.Rows.Count)
                    grd.DataSheet.Mappings(0).TargetName = "n"
                End Sub
            Load(500)

            Dim gs As GenerateSQL = ClickOpening(Of GenerateSQL)(frm.biGenerateSQL)
            Try
                gs.txtTablename.Text = "numbers"
                ' No question: one would be answered Cancel and seen.
                Assert.Empty(Answering(Sub() gs.btnDisplaySQL.PerformClick(), "Cancel"))
                Dim Shown As String = gs.txtSQL.Text
                Dim Lines As String() = Shown.Split({vbCrLf}, StringSplitOptions.None)
                Assert.Equal(501, Lines.Length)
                Assert.Equal("INSERT INTO numbers (n) VALUES (500)", Lines(499))

                Load(501)
                Assert.Equal({"Large Batch Request"}, Answering(Sub() gs.btnDisplaySQL.PerformClick(), "Cancel"))
                Assert.Equal(Shown, gs.txtSQL.Text)

                Assert.Equal({"Large Batch Request"}, Answering(Sub() gs.btnDisplaySQL.PerformClick(), "No"))
                Lines = gs.txtSQL.Text.Split({vbCrLf}, StringSplitOptions.None)
                Assert.Equal(502, Lines.Length)
                Assert.Equal("INSERT INTO numbers (n) VALUES (501)", Lines(500))
            Finally
                gs.Close()
            End Try
        End Using
    End Sub

End Class
