Imports System.Runtime.CompilerServices

Namespace BrareNex.Libraries

    ''' <summary>Small helpers for text.</summary>
    Public Module CommonMod_Text

        ''' <summary>String.Format under a shorter name.</summary>
        Public Function FormatStr(ByVal Format As String, ByVal ParamArray Args() As Object) As String
            Return String.Format(Format, Args)
        End Function

        ''' <summary>
        ''' Joins the items into one text: Prefix, then each item wrapped in ItemPrefix and
        ''' ItemSuffix with Separator between them, then Suffix. An empty (or Nothing) array gives
        ''' EmptyText. With the last five all "", this is String.Join(Separator, Items).
        ''' </summary>
        <Extension()> _
        Public Function ToString(ByVal Items() As String, ByVal Separator As String, ByVal ItemPrefix As String, ByVal ItemSuffix As String, ByVal Prefix As String, ByVal Suffix As String, ByVal EmptyText As String) As String
            If Items Is Nothing OrElse Items.Length = 0 Then Return EmptyText
            Dim sb As New System.Text.StringBuilder(Prefix)
            For X As Integer = 0 To Items.Length - 1
                If X > 0 Then sb.Append(Separator)
                sb.Append(ItemPrefix).Append(Items(X)).Append(ItemSuffix)
            Next
            Return sb.Append(Suffix).ToString
        End Function

    End Module

End Namespace
