' DataSheet holds the settings for one data source and the mapping of its columns to target names,
' and ColumnMapping is a single entry in that mapping. ReadFromDataSource reads a DataTable and
' then passes it to LoadMappings, which adds a mapping for each column not already present. The
' mapping collection is looked up by ColumnMapping.Key: the source name, or "=" plus the source
' index when there is no name, which is the same form the keyed constructor parses. The copy
' constructor duplicates every setting and gives the new sheet its own mapping objects.
Imports System.Data
Imports BrareNex.Libraries

<Serializable()> _
Partial Public Class DataSheet

    Public Property SheetName As String = ""
    Public Property LastExportedFilename As String = ""
    Public Property DataSource As New dbConnection(0, "")
    Public Property Mappings As New KeyedCollection(Of ColumnMapping)
    Public Property MergeDataset As Boolean = False
    Public Property NullDisplayText As String = "<null>"
    Public Property SqlTableName As String = ""
    Public Property SqlPrimaryKeyColumn As String = ""
    Public Property SqlPrimaryKeyInsertable As Boolean = False


    Function ReadFromDataSource() As DataTable
        '== Read the data from the datasource
        Dim Tbl = ReadData(DataSource, MergeDataset, MissingSchemaAction.Ignore)

        '== Load/Update the mapping table
        LoadMappings(Tbl)

        '== Return the results of what we read
        Return Tbl
    End Function

    Sub LoadMappings(Tbl As DataTable)
        '== Loop through to create any new ones we need
        For X As Integer = 0 To Tbl.Columns.Count - 1
            ' The lookup works by column name because a named mapping's Key is its SourceName;
            ' existing entries are left unchanged, so target names already set survive a re-read.
            If Not Mappings.Contains(Tbl.Columns(X).ColumnName) Then
                ' UseQuotes comes from IsIn testing the column's converted SqlDbType against
                ' VarChar, Text and DateTime; the target name starts empty.
                Mappings.Add(New ColumnMapping(Tbl.Columns(X).ColumnName, "", IsIn(ToSqlDbType(Tbl.Columns(X).DataType), SqlDbType.VarChar, SqlDbType.Text, SqlDbType.DateTime)))
            End If
        Next
    End Sub

    Sub New()

    End Sub

    Sub New(CopyFrom As DataSheet, Optional NewName As String = "")
        With CopyFrom
            ' The original connection is passed to the dbConnection constructor instead of the
            ' same reference being assigned.
            DataSource = New dbConnection(.DataSource)
            LastExportedFilename = .LastExportedFilename
            MergeDataset = .MergeDataset
            NullDisplayText = .NullDisplayText
            ' An empty NewName keeps the original sheet's name.
            If NewName = "" Then NewName = .SheetName
            SheetName = NewName
            SqlPrimaryKeyColumn = .SqlPrimaryKeyColumn
            SqlPrimaryKeyInsertable = .SqlPrimaryKeyInsertable
            SqlTableName = .SqlTableName

            '- Mappings are a copy
            For X As Integer = 0 To .Mappings.Count - 1
                ' Copy builds a new ColumnMapping, so later edits to this sheet's mappings leave
                ' the source sheet's mappings unchanged.
                Mappings.Add(.Mappings(X).Copy)
            Next
        End With

    End Sub

End Class

<Serializable()> _
Public Class ColumnMapping
    Implements IIndexableObject

    Public Property SourceName As String = ""
    Public Property SourceIndex As Integer = -1
    Public Property TargetName As String = ""
    Public Property UseQuotes As Boolean = True
    Public Property NullSQL As String = "NULL"

    ''' <summary>
    ''' KeyType is ignored; for example, SourceName "" and SourceIndex 3 give the key "=3".
    ''' </summary>
    ReadOnly Property Key(Optional ByVal KeyType As Object = Nothing) As String Implements IIndexableObject.Key
        Get
            If SourceName <> "" Then Return SourceName
            Return "=" & SourceIndex.ToString.Trim
        End Get
    End Property

    Sub New()

    End Sub

    Sub New(ByVal SourceKey As String, Optional ByVal Target As String = "", Optional ByVal mUseQuotes As Boolean = True)
        If SourceKey.StartsWith("=") Then
            ' For "=3", Substring(1) gives "3", which is converted implicitly to Integer; text
            ' that is not numeric throws InvalidCastException.
            SourceIndex = SourceKey.Substring(1)
        Else
            SourceName = SourceKey
        End If
        TargetName = Target
        UseQuotes = mUseQuotes
    End Sub

    Public Overrides Function ToString() As String
        ' Only SourceName is shown, so a mapping keyed by index displays as " -> " followed by the
        ' target.
        Return SourceName & " -> " & TargetName
    End Function

    Public Function Copy() As ColumnMapping
        Dim R As New ColumnMapping
        With R
            .SourceIndex = SourceIndex
            .SourceName = SourceName
            .TargetName = TargetName
            .UseQuotes = UseQuotes
            .NullSQL = NullSQL
        End With
        Return R
    End Function

End Class
