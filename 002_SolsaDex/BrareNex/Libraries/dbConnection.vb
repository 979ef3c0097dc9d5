Imports System.Data.Odbc

Namespace BrareNex.Libraries

    ''' <summary>
    ''' Where a sheet's data comes from: the source type, the connection string (or file) and the
    ''' select (or worksheet, or table). It is serialized into project files and form resources.
    ''' </summary>
    <Serializable()> _
    Public Class dbConnection

        ''' <summary>What the connection is for; passed to the connection builder.</summary>
        Public Enum ObjectiveEnum
            MakeDataEdits
            DataFetch
            ExportSource
        End Enum

        Private mSqlSelect As String = ""

        Public Property DataSourceType As DataSourceTypeEnum = DataSourceTypeEnum.Sql
        Public Property ConnectionString As String = ""

        ''' <summary>
        ''' The SQL text, worksheet name or table name. Never Nothing: a project file saves it as is
        ''' and reads it back with CStr, which fails on a null.
        ''' </summary>
        Public Property SqlSelect As String
            Get
                Return mSqlSelect
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = ""
                mSqlSelect = value
            End Set
        End Property

        Sub New(ByVal Type As DataSourceTypeEnum, ByVal ConnectionString As String)
            Me.DataSourceType = Type
            Me.ConnectionString = ConnectionString
        End Sub

        Sub New(ByVal CopyFrom As dbConnection)
            DataSourceType = CopyFrom.DataSourceType
            ConnectionString = CopyFrom.ConnectionString
            SqlSelect = CopyFrom.SqlSelect
        End Sub

        ''' <summary>
        ''' Reads the source into one table, never Nothing. Sql runs SqlSelect through ODBC; a batch
        ''' giving several result tables returns the first one, or, with Merge, all of them merged
        ''' into the first with MissingAction. MSExcel reads the worksheet named SqlSelect with its
        ''' first row as column names. DataTable reads the table named SqlSelect from the XML
        ''' DataSet file. Errors are thrown to the caller.
        ''' </summary>
        Public Function ReadTable(Optional ByVal Merge As Boolean = False, Optional ByVal MissingAction As MissingSchemaAction = MissingSchemaAction.Ignore) As DataTable
            Select Case DataSourceType
                Case DataSourceTypeEnum.MSExcel
                    Return ReadWorksheet()
                Case DataSourceTypeEnum.DataTable
                    Return ReadXmlTable()
                Case Else
                    Dim ds As New DataSet
                    Using cn As New OdbcConnection(ConnectionString)
                        Using da As New OdbcDataAdapter(SqlSelect, cn)
                            da.Fill(ds)
                        End Using
                    End Using
                    ' A statement that returns no rows set (an UPDATE, say) gives an empty table.
                    If ds.Tables.Count = 0 Then Return New DataTable
                    Dim Tbl As DataTable = ds.Tables(0)
                    If Merge Then
                        For X As Integer = 1 To ds.Tables.Count - 1
                            Tbl.Merge(ds.Tables(X), False, MissingAction)
                        Next
                    End If
                    Return Tbl
            End Select
        End Function

        Private Function OpenWorkbook(ByVal xReader As Syncfusion.XlsIO.ExcelEngine) As Syncfusion.XlsIO.IWorkbook
            ' The same rule as the program's Excel import: ".xls" is the old format.
            Dim xVersion As Syncfusion.XlsIO.ExcelVersion = Syncfusion.XlsIO.ExcelVersion.Excel2010
            If ConnectionString.ToLower.Trim.EndsWith(".xls") Then xVersion = Syncfusion.XlsIO.ExcelVersion.Excel97to2003
            Return xReader.Excel.Workbooks.Open(ConnectionString, xVersion)
        End Function

        Private Function ReadWorksheet() As DataTable
            Dim xReader As New Syncfusion.XlsIO.ExcelEngine
            Try
                Dim wb As Syncfusion.XlsIO.IWorkbook = OpenWorkbook(xReader)
                For Ix As Integer = 0 To wb.Worksheets.Count - 1
                    If String.Compare(wb.Worksheets(Ix).Name, SqlSelect.Trim, True) = 0 Then
                        Return wb.Worksheets(Ix).ExportDataTable(wb.Worksheets(Ix).UsedRange, Syncfusion.XlsIO.ExcelExportDataTableOptions.ColumnNames Or Syncfusion.XlsIO.ExcelExportDataTableOptions.ComputedFormulaValues)
                    End If
                Next
                Throw New ArgumentException(String.Format("The workbook '{0}' has no worksheet named '{1}'.", ConnectionString, SqlSelect))
            Finally
                xReader.ThrowNotSavedOnDestroy = False
                xReader.Dispose()
            End Try
        End Function

        Private Function ReadXmlDataSet() As DataSet
            Dim ds As New DataSet
            ' DTDs are ignored and no resolver is set, as in the program's XML import.
            Dim xrSettings As New Xml.XmlReaderSettings With {.DtdProcessing = Xml.DtdProcessing.Ignore, .XmlResolver = Nothing}
            Using xrFile As Xml.XmlReader = Xml.XmlReader.Create(ConnectionString, xrSettings)
                ds.ReadXml(xrFile)
            End Using
            Return ds
        End Function

        Private Function ReadXmlTable() As DataTable
            Dim ds As DataSet = ReadXmlDataSet()
            If Not ds.Tables.Contains(SqlSelect.Trim) Then
                Throw New ArgumentException(String.Format("The file '{0}' has no table named '{1}'.", ConnectionString, SqlSelect))
            End If
            Return ds.Tables(SqlSelect.Trim).Copy
        End Function

        ''' <summary>
        ''' The names SqlSelect can take for a file source: the workbook's worksheets or the XML
        ''' file's tables. A Sql source gives an empty list.
        ''' </summary>
        Friend Function GetSourceNames() As List(Of String)
            Dim R As New List(Of String)
            Select Case DataSourceType
                Case DataSourceTypeEnum.MSExcel
                    Dim xReader As New Syncfusion.XlsIO.ExcelEngine
                    Try
                        Dim wb As Syncfusion.XlsIO.IWorkbook = OpenWorkbook(xReader)
                        For Ix As Integer = 0 To wb.Worksheets.Count - 1
                            R.Add(wb.Worksheets(Ix).Name)
                        Next
                    Finally
                        xReader.ThrowNotSavedOnDestroy = False
                        xReader.Dispose()
                    End Try
                Case DataSourceTypeEnum.DataTable
                    For Each Tbl As DataTable In ReadXmlDataSet().Tables
                        R.Add(Tbl.TableName)
                    Next
            End Select
            Return R
        End Function

        ''' <summary>The column names the source returns, in order.</summary>
        Public Function GetFieldNames() As List(Of String)
            Dim R As New List(Of String)
            For Each Col As DataColumn In ReadTable().Columns
                R.Add(Col.ColumnName)
            Next
            Return R
        End Function

        ''' <summary>
        ''' Splits a text-export template at each "__" (where a field goes): "__,__" gives
        ''' {"", ",", ""}, that is the start, the separator and the end.
        ''' </summary>
        Public Shared Function GetTextSplitters(ByVal Template As String) As String()
            Return Split(Template, "__")
        End Function

    End Class

End Namespace
