Namespace BrareNex.SharedControls

    ''' <summary>One entry of the PR combo boxes.</summary>
    Public Class ComboItem
        ''' <summary>A value the caller picks the entry by (not shown).</summary>
        Public Property Code As String = ""
        ''' <summary>The caption shown.</summary>
        Public Property Text As String = ""
        ''' <summary>A number the caller picks the entry by (not shown).</summary>
        Public Property ID As Integer = -1
        ''' <summary>A description shown under the caption where the box shows it.</summary>
        Public Property ExtraText As String = ""
        ''' <summary>A picture shown before the caption where the box shows it.</summary>
        Public Property Image As Image = Nothing

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>The entries of a PR combo box, kept in the box's own list.</summary>
    Public Class ComboItemCollection
        Private ReadOnly mItems As ComboBox.ObjectCollection

        Friend Sub New(ByVal Owner As ComboBox)
            mItems = Owner.Items
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As ComboItem
            Get
                Return CType(mItems(Index), ComboItem)
            End Get
        End Property

        Public Function Add(ByVal Code As String, ByVal Text As String, ByVal ID As Integer) As ComboItem
            Dim Itm As New ComboItem With {.Code = Code, .Text = Text, .ID = ID}
            mItems.Add(Itm)
            Return Itm
        End Function

        Public Function Add(ByVal ID As Integer, ByVal Text As String, ByVal ExtraText As String, ByVal Image As Image) As ComboItem
            Dim Itm As New ComboItem With {.ID = ID, .Text = Text, .ExtraText = ExtraText, .Image = Image}
            mItems.Add(Itm)
            Return Itm
        End Function

        Public Sub Clear()
            mItems.Clear()
        End Sub
    End Class

End Namespace
