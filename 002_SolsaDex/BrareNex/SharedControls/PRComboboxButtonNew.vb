Namespace BrareNex.SharedControls

    ''' <summary>
    ''' A pick-only combo box whose list shows each entry's picture and caption and, with
    ''' ShowExtraText, its description in grey under the caption.
    ''' </summary>
    Public Class PRComboboxButtonNew
        Inherits PRCombobox

        ''' <summary>The picture shown for entries that have none (Nothing shows no picture).</summary>
        Public Property NullImage As Image = Nothing

        Private mShowExtraText As Boolean = False

        ''' <summary>Shows each entry's ExtraText under its caption in the list.</summary>
        Public Property ShowExtraText As Boolean
            Get
                Return mShowExtraText
            End Get
            Set(ByVal value As Boolean)
                mShowExtraText = value
                ' With descriptions, each entry takes four lines: the caption and up to three
                ' lines of description.
                ItemHeight = If(value, 4 * Font.Height + 6, Font.Height + 2)
            End Set
        End Property

        Public Sub New()
            MyBase.New()
            DrawMode = DrawMode.OwnerDrawFixed
        End Sub

        Private Function ImageOf(ByVal Itm As ComboItem) As Image
            If Itm.Image IsNot Nothing Then Return Itm.Image
            Return NullImage
        End Function

        Private Function TextLeft(ByVal Itm As ComboItem) As Integer
            If ImageOf(Itm) Is Nothing Then Return 2
            Return 22
        End Function

        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 AndAlso e.Index < Items.Count Then
                Dim Itm As ComboItem = Items(e.Index)
                Dim x As Integer = e.Bounds.Left + TextLeft(Itm)
                Dim Img As Image = ImageOf(Itm)
                If Img IsNot Nothing Then e.Graphics.DrawImage(Img, e.Bounds.Left + 2, e.Bounds.Top + 2, 16, 16)
                Dim Fore As Color = If((e.State And DrawItemState.Selected) = DrawItemState.Selected, SystemColors.HighlightText, ForeColor)
                TextRenderer.DrawText(e.Graphics, Itm.Text, Font, New Point(x, e.Bounds.Top + 2), Fore)
                ' The edit part of the box shows the caption only.
                If mShowExtraText AndAlso Itm.ExtraText <> "" AndAlso (e.State And DrawItemState.ComboBoxEdit) <> DrawItemState.ComboBoxEdit Then
                    Dim Grey As Color = If((e.State And DrawItemState.Selected) = DrawItemState.Selected, SystemColors.HighlightText, SystemColors.GrayText)
                    Dim r As New Rectangle(x, e.Bounds.Top + Font.Height + 3, e.Bounds.Right - x - 2, e.Bounds.Height - Font.Height - 3)
                    TextRenderer.DrawText(e.Graphics, Itm.ExtraText, Font, r, Grey, TextFormatFlags.WordBreak Or TextFormatFlags.EndEllipsis)
                End If
            End If
            e.DrawFocusRectangle()
            MyBase.OnDrawItem(e)
        End Sub

    End Class

End Namespace
