Namespace BrareNex.Libraries

    ''' <summary>Small helpers for values, types and tables.</summary>
    Public Module CommonMod_Data

        ''' <summary>Returns Replacement when Value is DBNull or Nothing, else Value.</summary>
        Public Function IsNull(ByVal Value As Object, ByVal Replacement As Object) As Object
            If Value Is Nothing OrElse IsDBNull(Value) Then Return Replacement
            Return Value
        End Function

        ''' <summary>
        ''' True when Value equals one of Values. The values may be passed one by one or as a
        ''' single array.
        ''' </summary>
        Public Function IsIn(ByVal Value As Object, ByVal ParamArray Values() As Object) As Boolean
            For Each V As Object In Values
                ' An array literal of a value type arrives as one element holding the array.
                If TypeOf V Is Array Then
                    For Each Vi As Object In CType(V, Array)
                        If Object.Equals(Value, Vi) Then Return True
                    Next
                ElseIf Object.Equals(Value, V) Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>The SQL type that holds values of a .NET type; unknown types give Variant.</summary>
        Public Function ToSqlDbType(ByVal T As Type) As SqlDbType
            Select Case Type.GetTypeCode(T)
                Case TypeCode.String, TypeCode.Char : Return SqlDbType.VarChar
                Case TypeCode.DateTime : Return SqlDbType.DateTime
                Case TypeCode.Boolean : Return SqlDbType.Bit
                Case TypeCode.Byte : Return SqlDbType.TinyInt
                Case TypeCode.SByte, TypeCode.Int16 : Return SqlDbType.SmallInt
                Case TypeCode.UInt16, TypeCode.Int32 : Return SqlDbType.Int
                Case TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64 : Return SqlDbType.BigInt
                Case TypeCode.Single : Return SqlDbType.Real
                Case TypeCode.Double : Return SqlDbType.Float
                Case TypeCode.Decimal : Return SqlDbType.Decimal
            End Select
            If T Is GetType(Guid) Then Return SqlDbType.UniqueIdentifier
            If T Is GetType(Byte()) Then Return SqlDbType.VarBinary
            If T Is GetType(TimeSpan) Then Return SqlDbType.Time
            If T Is GetType(DateTimeOffset) Then Return SqlDbType.DateTimeOffset
            Return SqlDbType.Variant
        End Function

        ''' <summary>
        ''' A copy of the rows of Tbl that match RowFilter, in Sort order; an empty table with the
        ''' same columns when none match.
        ''' </summary>
        Public Function ToFilteredTable(ByVal Tbl As DataTable, ByVal RowFilter As String, ByVal Sort As String) As DataTable
            Return New DataView(Tbl, RowFilter, Sort, DataViewRowState.CurrentRows).ToTable()
        End Function

    End Module

End Namespace
