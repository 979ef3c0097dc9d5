Imports BrareNex.Libraries

Partial Public Class DataSheet

    ''' <summary>
    ''' Reads the rows cn describes into one table, never Nothing. With Merge, a source giving several
    ''' result tables has them merged into the first with MissingAction; otherwise the first is
    ''' returned. It runs on a thread-pool thread (DataGrid.Populate), so it touches no controls, and
    ''' read errors are thrown to the caller.
    ''' </summary>
    Public Function ReadData(ByVal cn As dbConnection, ByVal Merge As Boolean, Optional ByVal MissingAction As MissingSchemaAction = MissingSchemaAction.Ignore) As DataTable
        Return cn.ReadTable(Merge, MissingAction)
    End Function

End Class
