Imports System.Data.Odbc
Imports System.IO
Imports DevComponents.DotNetBar
Imports SolsaDex
Imports Xunit

''' <summary>
''' The data the tests work on: temp files, XML DataSet files, the test PostgreSQL database and
''' the sheets' grids on the main window's tabs.
''' </summary>
Friend Module TestData

    ''' <summary>The test database (see the README): PostgreSQL on this machine through its ODBC driver.</summary>
    Public Const PgConnection As String = "Driver={PostgreSQL Unicode};Server=localhost;Port=5432;Database=solsadex;Uid=solsadex;Pwd=solsadex;"

    ''' <summary>A new file name in the temp folder: SolsaDex, Prefix, '_', a new GUID and Extension.</summary>
    Public Function TempName(ByVal Prefix As String, ByVal Extension As String) As String
        Return Path.Combine(Path.GetTempPath(), "SolsaDex" & Prefix & "_" & Guid.NewGuid().ToString("N") & Extension)
    End Function

    ''' <summary>Writes the tables to a new XML DataSet file in the temp folder (see TempName); returns its path.</summary>
    Public Function WriteXmlFile(ByVal Prefix As String, ByVal ParamArray Tables() As DataTable) As String
        Dim Filename As String = TempName(Prefix, ".xml")
        SaveXml(Filename, Tables)
        Return Filename
    End Function

    ''' <summary>Writes (or overwrites) the XML DataSet file with the tables, with their schema.</summary>
    Public Sub SaveXml(ByVal Filename As String, ByVal ParamArray Tables() As DataTable)
        Dim ds As New DataSet("Data")
        ds.Tables.AddRange(Tables)
        ds.WriteXml(Filename, XmlWriteMode.WriteSchema)
    End Sub

    ''' <summary>Runs Sql on the open connection, with Values for its ? marks in order.</summary>
    Public Sub Execute(ByVal cn As OdbcConnection, ByVal Sql As String, ByVal ParamArray Values() As Object)
        Using cmd As New OdbcCommand(Sql, cn)
            For Each Value As Object In Values
                cmd.Parameters.AddWithValue("p" & cmd.Parameters.Count, Value)
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Drops the table from the test database.</summary>
    Public Sub DropTable(ByVal Tablename As String)
        Using cn As New OdbcConnection(PgConnection)
            cn.Open()
            Execute(cn, "DROP TABLE " & Tablename)
        End Using
    End Sub

    ''' <summary>A table Name (String), Age (Integer) with the given rows; Nothing gives a null age.</summary>
    Public Function People(ByVal TableName As String, ByVal ParamArray Rows()() As Object) As DataTable
        Dim t As New DataTable(TableName)
        t.Columns.Add("Name", GetType(String))
        t.Columns.Add("Age", GetType(Integer))
        For Each r As Object() In Rows
            t.Rows.Add(r(0), If(r(1), DBNull.Value))
        Next
        Return t
    End Function

    ''' <summary>
    ''' The selected sheet, filled with People Ann 31, Bob 42 and Cleo 27 as an import leaves it
    ''' (cursor on row 1, column 1); returns its grid.
    ''' </summary>
    Public Function LoadedGrid(ByVal frm As DataManager) As DataGrid
        Dim grd As DataGrid = SelectedGrid(frm)
        grd.ReloadFromSource(People("People", {"Ann", 31}, {"Bob", 42}, {"Cleo", 27}))
        Return grd
    End Function

    ''' <summary>The grid of the sheet on the tab.</summary>
    Public Function GridOn(ByVal Tab As SuperTabItem) As DataGrid
        Return Assert.IsType(Of DataGrid)(Tab.AttachedControl.Controls(0))
    End Function

    ''' <summary>The grid of the sheet on tab Ix.</summary>
    Public Function GridOf(ByVal frm As DataManager, ByVal Ix As Integer) As DataGrid
        Return GridOn(CType(frm.tabMain.Tabs(Ix), SuperTabItem))
    End Function

    ''' <summary>The grid of the selected sheet.</summary>
    Public Function SelectedGrid(ByVal frm As DataManager) As DataGrid
        Return GridOn(frm.tabMain.SelectedTab)
    End Function

End Module
