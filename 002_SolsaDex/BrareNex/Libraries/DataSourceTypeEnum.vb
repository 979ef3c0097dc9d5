Namespace BrareNex.Libraries

    ''' <summary>
    ''' The kind of source a dbConnection reads. The numeric values are saved in project files, so
    ''' they must never change; 0 is the default of a blank sheet.
    ''' </summary>
    Public Enum DataSourceTypeEnum As Byte
        ''' <summary>ConnectionString is an ODBC connection string, SqlSelect the SQL to run.</summary>
        Sql = 0
        ''' <summary>ConnectionString is the workbook file, SqlSelect the worksheet name.</summary>
        MSExcel = 1
        ''' <summary>ConnectionString is an XML DataSet file, SqlSelect the table name.</summary>
        DataTable = 2
    End Enum

End Namespace
