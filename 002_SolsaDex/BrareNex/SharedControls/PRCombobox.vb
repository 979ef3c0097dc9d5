Imports System.ComponentModel

Namespace BrareNex.SharedControls

    ''' <summary>A pick-only combo box whose entries are ComboItems.</summary>
    Public Class PRCombobox
        Inherits ComboBox
        Implements ISupportInitialize

        ''' <summary>
        ''' The wrapper holds the base box's own Items list, so entries added through it are the
        ''' ones the box shows and picks from; it is made once per box and never replaced.
        ''' </summary>
        Private ReadOnly mItems As ComboItemCollection

        Public Sub New()
            MyBase.New()
            mItems = New ComboItemCollection(Me)
            ' DropDownList makes the box pick-only, and the caption shown for the picked entry
            ' comes from ComboItem.ToString.
            DropDownStyle = ComboBoxStyle.DropDownList
        End Sub

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Shadows ReadOnly Property Items As ComboItemCollection
            Get
                Return mItems
            End Get
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Shadows ReadOnly Property SelectedItem As ComboItem
            Get
                ' With no entry picked the base value is Nothing, so this gives Nothing too.
                Return CType(MyBase.SelectedItem, ComboItem)
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
