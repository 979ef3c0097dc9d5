' Stand-in for DevComponents.DotNetBar items (BaseItem, ButtonItem, LabelItem, TextBoxItem,
' ComboBoxItem, ItemContainer, ...). Items are not controls: the bar, ribbon or menu that holds
' them shows each one as a WinForms tool strip item, menu item or control.

Imports System.Collections.ObjectModel

Namespace DevComponents.DotNetBar

    ''' <summary>A list of items that tells its owner when items are added, removed or moved.</summary>
    Public Class SubItemsCollection
        Inherits Collection(Of BaseItem)

        Friend Event ItemAdded(item As BaseItem)
        Friend Event ItemRemoved(item As BaseItem, index As Integer)
        Friend Event Clearing()
        Friend Event Moved()

        Public Sub AddRange(items As BaseItem())
            For Each it As BaseItem In items
                Add(it)
            Next
        End Sub

        ''' <summary>Puts an item at another place in the list, as when the user drags a tab.</summary>
        Friend Sub Move(item As BaseItem, newIndex As Integer)
            Items.Remove(item)
            Items.Insert(newIndex, item)
            RaiseEvent Moved()
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As BaseItem)
            MyBase.InsertItem(index, item)
            RaiseEvent ItemAdded(item)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Dim item As BaseItem = Me(index)
            MyBase.RemoveItem(index)
            RaiseEvent ItemRemoved(item, index)
        End Sub

        ''' <summary>
        ''' Removes the items held when it starts, one at a time, so the owner hears of each removal.
        ''' An item the owner adds meanwhile stays.
        ''' </summary>
        Protected Overrides Sub ClearItems()
            RaiseEvent Clearing()
            For Each it As BaseItem In Items.ToList
                Remove(it)
            Next
        End Sub
    End Class

    ''' <summary>Common base of every item.</summary>
    Public Class BaseItem
        Private pText As String = ""
        Private pVisible As Boolean = True
        Private WithEvents pSubItems As New SubItemsCollection

        Public Event Click As EventHandler
        ''' <summary>Raised when something shown of the item changes, so its views can follow.</summary>
        Friend Event Changed As EventHandler

        Public Property Name As String = ""
        Public Property BeginGroup As Boolean

        Public Overridable Property Text As String
            Get
                Return pText
            End Get
            Set(value As String)
                pText = value
                OnChanged()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return pVisible
            End Get
            Set(value As Boolean)
                pVisible = value
                OnChanged()
            End Set
        End Property

        Public ReadOnly Property SubItems As SubItemsCollection
            Get
                Return pSubItems
            End Get
        End Property

        Protected Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub

        Private Sub pSubItems_Changed() Handles pSubItems.ItemAdded, pSubItems.ItemRemoved, pSubItems.Moved
            OnChanged()
        End Sub

#Region "Views"
        ''' <summary>The control that shows the item inside an ItemContainer.</summary>
        Friend Overridable Function CreateView() As Control
            Dim lbl As New Label With {.AutoSize = True, .Text = Text, .Visible = Visible}
            AddHandler Changed, Sub() lbl.Text = Text
            Return lbl
        End Function

        ''' <summary>The tool strip item that shows the item on a bar or ribbon.</summary>
        Friend Overridable Function CreateStripItem() As ToolStripItem
            Dim view As Control = CreateView()
            view.Size = view.PreferredSize
            Dim host As New ToolStripControlHost(view)
            host.Visible = Visible
            AddHandler view.SizeChanged, Sub() host.Size = view.Size
            AddHandler Changed, Sub() host.Visible = Visible
            Return host
        End Function

        ''' <summary>The menu item that shows the item in a drop-down or context menu.</summary>
        Friend Overridable Function CreateMenuItem() As ToolStripMenuItem
            Dim mi As New ToolStripMenuItem(Text)
            FillMenu(mi.DropDownItems, SubItems)
            AddHandler mi.Click, Sub() OnClick()
            Return mi
        End Function

        ''' <summary>Fills a menu from items: hidden items are left out, BeginGroup adds a separator.</summary>
        Friend Shared Sub FillMenu(target As ToolStripItemCollection, items As SubItemsCollection)
            target.Clear()
            For Each it As BaseItem In items
                If Not it.Visible Then Continue For
                If it.BeginGroup AndAlso target.Count > 0 Then target.Add(New ToolStripSeparator)
                target.Add(it.CreateMenuItem())
            Next
        End Sub
#End Region
    End Class

    Public Class ButtonItem
        Inherits BaseItem

        Public Property CommandParameter As Object
        Public Property SplitButton As Boolean
        Public Property AutoExpandOnClick As Boolean
        Public Property Image As Image
        Public Property ImagePosition As eImagePosition
        Public Property ButtonStyle As eButtonStyle
        Public Property SubItemsExpandWidth As Integer
        Public Property RibbonWordWrap As Boolean = True
        Public Property Tooltip As String = ""

        ''' <summary>A button; with visible sub-items, a button that drops them down as a menu.</summary>
        Friend Overrides Function CreateStripItem() As ToolStripItem
            Dim b As ToolStripItem
            If SubItems.Any(Function(it) it.Visible) Then
                Dim dd As New ToolStripDropDownButton(Text, Image)
                FillMenu(dd.DropDownItems, SubItems)
                AddHandler dd.DropDownOpening, Sub() FillMenu(dd.DropDownItems, SubItems)
                b = dd
            Else
                b = New ToolStripButton(Text, Image)
                AddHandler b.Click, Sub() OnClick()
            End If
            If ImagePosition = eImagePosition.Top Then b.TextImageRelation = TextImageRelation.ImageAboveText
            b.AutoToolTip = False
            b.ToolTipText = Tooltip
            b.Visible = Visible
            AddHandler Changed, Sub()
                                    b.Text = Text
                                    b.Visible = Visible
                                End Sub
            Return b
        End Function

        Friend Overrides Function CreateMenuItem() As ToolStripMenuItem
            Dim mi As ToolStripMenuItem = MyBase.CreateMenuItem()
            mi.Image = Image
            mi.ToolTipText = Tooltip
            Return mi
        End Function
    End Class

    ''' <summary>The ribbon's File button: a button item whose sub-items drop down as a menu.</summary>
    Public Class ApplicationButton
        Inherits ButtonItem

        Public Property CanCustomize As Boolean = True
        Public Property HotTrackingStyle As eHotTrackingStyle
        Public Property ImageFixedSize As Size
        Public Property ImagePaddingHorizontal As Integer
        Public Property ImagePaddingVertical As Integer
        Public Property ShowSubItems As Boolean = True
    End Class

    Public Class LabelItem
        Inherits BaseItem

        Public Property ForeColor As Color = Color.Empty
        Public Property ItemAlignment As eItemAlignment

        Friend Overrides Function CreateStripItem() As ToolStripItem
            Dim lbl As New ToolStripLabel(Text) With {.Visible = Visible}
            If Not ForeColor.IsEmpty Then lbl.ForeColor = ForeColor
            If ItemAlignment = eItemAlignment.Far Then lbl.Alignment = ToolStripItemAlignment.Right
            AddHandler Changed, Sub()
                                    lbl.Text = Text
                                    lbl.Visible = Visible
                                End Sub
            Return lbl
        End Function
    End Class

    ''' <summary>An editable text box; the item owns the TextBox, so Text works whether shown or not.</summary>
    Public Class TextBoxItem
        Inherits BaseItem

        Private ReadOnly pBox As New TextBox With {.Width = 150}

        Public Property WatermarkText As String = ""
        Public Property WatermarkColor As Color

        Public Overrides Property Text As String
            Get
                Return pBox.Text
            End Get
            Set(value As String)
                pBox.Text = value
            End Set
        End Property

        Friend Overrides Function CreateView() As Control
            Return pBox
        End Function
    End Class

    ''' <summary>A combo box with an optional caption in front; the item owns the ComboBox.</summary>
    Public Class ComboBoxItem
        Inherits BaseItem

        Private ReadOnly pCombo As New ComboBox With {.Dock = DockStyle.Fill}

        Public Property Caption As String = ""
        Public Property AlwaysShowCaption As Boolean

        Public ReadOnly Property Items As ComboBox.ObjectCollection
            Get
                Return pCombo.Items
            End Get
        End Property

        Public Overrides Property Text As String
            Get
                Return pCombo.Text
            End Get
            Set(value As String)
                pCombo.Text = value
            End Set
        End Property

        Public Property DropDownStyle As ComboBoxStyle
            Get
                Return pCombo.DropDownStyle
            End Get
            Set(value As ComboBoxStyle)
                pCombo.DropDownStyle = value
            End Set
        End Property

        Public Property DropDownHeight As Integer
            Get
                Return pCombo.DropDownHeight
            End Get
            Set(value As Integer)
                pCombo.DropDownHeight = value
            End Set
        End Property

        Friend Overrides Function CreateView() As Control
            Dim pnl As New Panel With {.Size = New Size(150, Math.Max(pCombo.Height, pCombo.PreferredHeight))}
            pnl.Controls.Add(pCombo)
            ' The combo keeps the height of its font; the panel follows it.
            AddHandler pCombo.SizeChanged, Sub() pnl.Height = pCombo.Height
            If Caption <> "" Then
                pnl.Controls.Add(New Label With {.Text = Caption, .AutoSize = True, .Dock = DockStyle.Left,
                                                 .TextAlign = ContentAlignment.MiddleLeft})
            End If
            Return pnl
        End Function
    End Class

    ''' <summary>Lays its sub-items out in a column (Vertical) or a row.</summary>
    Public Class ItemContainer
        Inherits BaseItem

        Private ReadOnly pBackgroundStyle As New ElementStyle
        Private ReadOnly pTitleStyle As New ElementStyle

        Public Property LayoutOrientation As eOrientation
        Public Property MinimumSize As Size
        Public Property VerticalItemAlignment As eVerticalItemsAlignment

        Public ReadOnly Property BackgroundStyle As ElementStyle
            Get
                Return pBackgroundStyle
            End Get
        End Property

        Public ReadOnly Property TitleStyle As ElementStyle
            Get
                Return pTitleStyle
            End Get
        End Property

        Friend Overrides Function CreateView() As Control
            Dim flow As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False, .Visible = Visible}
            If LayoutOrientation = eOrientation.Vertical Then flow.FlowDirection = FlowDirection.TopDown
            Dim width As Integer = If(MinimumSize.Width > 0, MinimumSize.Width, 150)
            For Each it As BaseItem In SubItems
                Dim view As Control = it.CreateView()
                If LayoutOrientation = eOrientation.Vertical Then view.Width = width
                view.Visible = it.Visible
                view.Margin = New Padding(1)
                flow.Controls.Add(view)
            Next
            Return flow
        End Function
    End Class

    ''' <summary>The quick access toolbar's customize item; the program only hides it.</summary>
    Public Class QatCustomizeItem
        Inherits BaseItem
    End Class

End Namespace
