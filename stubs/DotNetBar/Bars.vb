' Stand-in for DevComponents.DotNetBar's Bar (a strip of items, used as a status bar) and
' ContextMenuBar (hidden at run time; opens an item's sub-items as a context menu), built on
' WinForms' ToolStrip and ContextMenuStrip.

Imports System.ComponentModel

Namespace DevComponents.DotNetBar

    ''' <summary>Shows its items in a row; LabelItems with ItemAlignment Far sit at the right end.</summary>
    Public Class Bar
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly pStrip As New ToolStrip With {.Dock = DockStyle.Fill, .GripStyle = ToolStripGripStyle.Hidden,
                                                       .Padding = New Padding(0), .CanOverflow = False}
        Private WithEvents pItems As New SubItemsCollection
        Private pBuilt As Boolean

        Public Property AntiAlias As Boolean
        Public Property Stretch As Boolean
        Public Property Style As eDotNetBarStyle

        Public Sub New()
            Controls.Add(pStrip)
        End Sub

        Public ReadOnly Property Items As SubItemsCollection
            Get
                Return pItems
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private Sub pItems_Changed() Handles pItems.ItemAdded, pItems.ItemRemoved, pItems.Moved
            If pBuilt Then BuildItems()
        End Sub

        Private Sub BuildItems()
            pBuilt = True
            pStrip.Items.Clear()
            For Each it As BaseItem In pItems
                pStrip.Items.Add(it.CreateStripItem())
            Next
        End Sub

        Protected Overrides Sub OnCreateControl()
            BuildItems()
            MyBase.OnCreateControl()
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            pStrip.Font = Font
            MyBase.OnFontChanged(e)
        End Sub
    End Class

    ''' <summary>Holds the items used as context menus; never shown itself.</summary>
    Public Class ContextMenuBar
        Inherits Bar

        Public Sub New()
            Visible = False
        End Sub

        ''' <summary>A right-click on the control opens the item's sub-items as a menu (built when it opens).</summary>
        Public Sub SetContextMenuEx(control As Control, item As BaseItem)
            Dim menu As New ContextMenuStrip
            AddHandler menu.Opening, Sub(sender As Object, e As CancelEventArgs)
                                         BaseItem.FillMenu(menu.Items, item.SubItems)
                                         e.Cancel = menu.Items.Count = 0
                                     End Sub
            control.ContextMenuStrip = menu
        End Sub
    End Class

End Namespace
