' ProjectFile is a DataSet that stores DataSheet definitions as XML in two tables: one row per
' sheet, and one row per column mapping linked to its sheet by SheetName and ordered by Seq.
' Callers Add each sheet and then SaveTo a file. LoadFrom, or the filename constructor, reads a
' file into the tables that CreateTables defines, and GetDataSheets rebuilds DataSheet objects,
' their connections and their ordered mappings from those rows. Because the sheet name is the only
' link, two sheets with the same name would each receive the mappings of both.
Imports Microsoft.VisualBasic.FileIO
Imports System.Data
Imports System.Data.SqlClient
Imports BrareNex.Libraries
Imports BrareNex.Libraries.CommonMod_Text

<Serializable()> _
Public Class ProjectFile
    Inherits DataSet


    Private Const nmDataSheets As String = "DataSheets"
    Private Const nmMappings As String = "ColumnMappings"

    Sub New()
        MyBase.New("SolsaDex_Project")
        CreateTables()
    End Sub

    Sub New(ByVal Filename As String)
        ' The tables exist before ReadXml, so rows read from the file fill the columns defined in
        ' CreateTables.
        Me.New
        '== If it exists, load it
        LoadFrom(Filename)
    End Sub

    Sub CreateTables()
        '== Build the DataTables
        '-DataSheets
        With Tables.Add(nmDataSheets).Columns
            .Add("SheetName", GetType(String))
            .Add("DataSource_Type", GetType(Short))
            ' This column name must match the one read in GetDataSheets and the one in files
            ' already saved.
            .Add("DataSource_ConnetionString", GetType(String))
            .Add("DataSource_SqlSelect", GetType(String))
            .Add("MergeDataset", GetType(Boolean))
            .Add("NullDisplayText", GetType(String))
            .Add("LastExportedFilename", GetType(String))
            .Add("SqlTableName", GetType(String))
            .Add("SqlPrimaryKeyColumn", GetType(String))
            .Add("SqlPrimaryKeyInsertable", GetType(Boolean))
        End With
        '- Mappings
        With Tables.Add(nmMappings).Columns
            .Add("SheetName", GetType(String))
            ' Seq records the mapping's 1-based position, so GetDataSheets can restore the
            ' original order.
            .Add("Seq", GetType(Integer))
            .Add("SourceColumnName", GetType(String))
            .Add("SourceColumnIndex", GetType(Integer))
            .Add("TargetFieldname", GetType(String))
            .Add("UseQuote", GetType(Boolean))
            .Add("NullValue", GetType(String))
        End With

    End Sub

    ''' <summary>
    ''' Rows are only appended, and nothing checks for an existing sheet, so adding the same sheet
    ''' twice stores its row and mappings twice.
    ''' </summary>
    Sub Add(ByVal DataObj As DataSheet)
        Dim DS As DataTable = Me.Tables(nmDataSheets)
        Dim Mpg As DataTable = Me.Tables(nmMappings)
        '-----------------
        '- Save the mapping details for this sheet so we can re-create it later if necessary
        With DataObj
            ' The values must follow the column order set in CreateTables.
            DS.Rows.Add(.SheetName, CShort(.DataSource.DataSourceType), .DataSource.ConnectionString _
                        , .DataSource.SqlSelect, .MergeDataset, .NullDisplayText, .LastExportedFilename _
                        , .SqlTableName, .SqlPrimaryKeyColumn, .SqlPrimaryKeyInsertable _
                        )
        End With

        '== For each column in the DS, save column mapping details
        For C As Integer = 0 To DataObj.Mappings.Count - 1
            Dim M As ColumnMapping = DataObj.Mappings(C)
            '== Record the mapping details
            Mpg.Rows.Add(DataObj.SheetName, (C + 1), M.SourceName _
                        , M.SourceIndex, M.TargetName, M.UseQuotes, M.NullSQL)
        Next

    End Sub

    Sub SaveTo(ByVal Filename As String)
        ' Writing the schema into the file keeps the column types when the file is read back.
        WriteXml(Filename, XmlWriteMode.WriteSchema)
    End Sub

    Sub LoadFrom(ByVal Filename As String)
        ' Rows read from the file are added to any rows the tables already hold.
        ReadXml(Filename)
    End Sub

    Function GetDataSheets() As List(Of DataSheet)
        Dim oResult As New List(Of DataSheet)
        '-- DataSheets
        Dim DS As DataTable = Me.Tables(nmDataSheets)
        Dim Mpg As DataTable = Me.Tables(nmMappings)
        For RowDS As Integer = 0 To DS.Rows.Count - 1
            '- Get the row
            With DS.Rows(RowDS)
                Dim dsMain As New DataSheet
                '-- Load Main Properties
                dsMain.SheetName = .Item("SheetName").ToString
                dsMain.LastExportedFilename = .Item("LastExportedFilename").ToString
                dsMain.NullDisplayText = .Item("NullDisplayText").ToString
                ' CBool throws if the stored value is DBNull, while the ToString calls above give
                ' an empty string.
                dsMain.MergeDataset = CBool(.Item("MergeDataset"))
                dsMain.SqlTableName = .Item("SqlTableName").ToString
                dsMain.SqlPrimaryKeyColumn = .Item("SqlPrimaryKeyColumn").ToString
                dsMain.SqlPrimaryKeyInsertable = CBool(.Item("SqlPrimaryKeyInsertable"))

                '-- DataSource properties
                Dim Conn As New dbConnection(CByte(CShort(.Item("DataSource_Type"))), .Item("DataSource_ConnetionString").ToString)
                ' Unlike the ToString calls, CStr throws if this value is DBNull.
                Conn.SqlSelect = CStr(.Item("DataSource_SqlSelect"))
                dsMain.DataSource = Conn

                '- Load the mapping collection
                Dim R As DataRow
                ' Single quotes are doubled so the filter expression stays valid, for example Q'1
                ' becomes Q''1; sorting on Seq returns the mappings in the order Add saved them.
                With ToFilteredTable(Mpg, FormatStr("SheetName = '{0}'", dsMain.SheetName.Replace("'", "''")), "Seq ASC")
                    For RM As Integer = 0 To .Rows.Count - 1
                        R = .Rows(RM)
                        '- Create the mapping details
                        dsMain.Mappings.Add(New ColumnMapping() With {.SourceName = R.Item("SourceColumnName").ToString _
                                                , .SourceIndex = CInt(R.Item("SourceColumnIndex")) _
                                                , .TargetName = R.Item("TargetFieldname").ToString _
                                                , .UseQuotes = CBool(R.Item("UseQuote")) _
                                                , .NullSQL = R.Item("NullValue").ToString _
                            })
                    Next
                End With

                '- Add the datasheet to the result
                oResult.Add(dsMain)

            End With
        Next


        '== Return what we got
        Return oResult
    End Function

End Class
