' Stand-in for DevComponents.DotNetBar's SuperTabControl, SuperTabItem and SuperTabControlPanel,
' built on WinForms' Panel and Button: a strip of tab buttons (each with a close box) over the
' panels, of which only the selected tab's panel is shown. Tabs can be dragged to a new place.

Imports System.ComponentModel

Namespace DevComponents.DotNetBar

    ''' <summary>
    ''' Carries no data here, unlike DotNetBar's event arguments, which give the old and the new
    ''' selected tab.
    ''' </summary>
    Public Class SuperTabStripSelectedTabChangedEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' Carries no data here, unlike DotNetBar's event arguments, which name the tab that was
    ''' removed.
    ''' </summary>
    Public Class SuperTabStripTabRemovedEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>A tab; its AttachedControl is the panel shown while the tab is selected.</summary>
    Public Class SuperTabItem
        Inherits BaseItem

        Private pAttachedControl As Control

        Public Property GlobalItem As Boolean
        Public Property Image As Image

        Public Property AttachedControl As Control
            Get
                Return pAttachedControl
            End Get
            Set(value As Control)
                pAttachedControl = value
                OnChanged()
            End Set
        End Property
    End Class

    ''' <summary>The page of a tab.</summary>
    Public Class SuperTabControlPanel
        Inherits Panel

        Public Property TabItem As SuperTabItem
    End Class

    Public Class SuperTabCloseBox
        Inherits BaseItem
    End Class

    ''' <summary>
    ''' The menu box is never shown here, because BuildStrip reads only the close box. DotNetBar's
    ''' tab strip can show a menu box that lists the tabs.
    ''' </summary>
    Public Class SuperTabMenuBox
        Inherits BaseItem
    End Class

    ''' <summary>The tab strip's boxes. Hiding it (Visible = False) hides the tabs' close boxes.</summary>
    Public Class SuperTabControlBox
        Inherits BaseItem

        Private ReadOnly pCloseBox As New SuperTabCloseBox
        Private ReadOnly pMenuBox As New SuperTabMenuBox

        Public ReadOnly Property CloseBox As SuperTabCloseBox
            Get
                Return pCloseBox
            End Get
        End Property

        Public ReadOnly Property MenuBox As SuperTabMenuBox
            Get
                Return pMenuBox
            End Get
        End Property
    End Class

    Public Class SuperTabControl
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly pStrip As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 26, .WrapContents = False}
        Private WithEvents pTabs As New SubItemsCollection
        Private WithEvents pControlBox As New SuperTabControlBox
        Private pSelectedTab As SuperTabItem
        Private pSelectedTabIndex As Integer
        Private pDragTab As SuperTabItem

        Public Event SelectedTabChanged As EventHandler(Of SuperTabStripSelectedTabChangedEventArgs)
        Public Event TabRemoved As EventHandler(Of SuperTabStripTabRemovedEventArgs)

        Public Property ReorderTabsEnabled As Boolean = True
        Public Property SelectedTabFont As Font
        Public Property TabFont As Font
        ''' <summary>
        ''' TabStyle is only stored here, and every tab is drawn as a flat WinForms button.
        ''' DotNetBar's SuperTabControl draws its tabs in the chosen style, such as
        ''' VisualStudio2008Dock.
        ''' </summary>
        Public Property TabStyle As eSuperTabStyle

        Public Sub New()
            Controls.Add(pStrip)
        End Sub

        ''' <summary>The tabs in the order the user sees them.</summary>
        Public ReadOnly Property Tabs As SubItemsCollection
            Get
                Return pTabs
            End Get
        End Property

        Public ReadOnly Property ControlBox As SuperTabControlBox
            Get
                Return pControlBox
            End Get
        End Property

        Public Property SelectedTab As SuperTabItem
            Get
                Return pSelectedTab
            End Get
            Set(value As SuperTabItem)
                If value Is pSelectedTab Then Exit Property
                pSelectedTab = value
                ShowSelectedTab()
                ShowSelectedPanel()
                RaiseEvent SelectedTabChanged(Me, New SuperTabStripSelectedTabChangedEventArgs)
            End Set
        End Property

        Public Property SelectedTabIndex As Integer
            Get
                If pSelectedTab Is Nothing Then Return pSelectedTabIndex
                Return pTabs.IndexOf(pSelectedTab)
            End Get
            Set(value As Integer)
                pSelectedTabIndex = value
                If value >= 0 AndAlso value < pTabs.Count Then SelectedTab = CType(pTabs(value), SuperTabItem)
            End Set
        End Property

        ''' <summary>Creates a tab with its panel, adds it at the end and returns it (not selected).</summary>
        Public Function CreateTab(text As String) As SuperTabItem
            Dim tab As New SuperTabItem With {.Text = text}
            Dim panel As New SuperTabControlPanel With {.Dock = DockStyle.Fill, .TabItem = tab}
            tab.AttachedControl = panel
            Controls.Add(panel)
            pTabs.Add(tab)
            Return tab
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ''' <summary>After the designer's settings, selects the tab at SelectedTabIndex.</summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If pSelectedTab Is Nothing AndAlso pTabs.Count > 0 Then
                SelectedTab = CType(pTabs(Math.Max(0, Math.Min(pSelectedTabIndex, pTabs.Count - 1))), SuperTabItem)
            End If
        End Sub

#Region "Tabs collection"
        Private Sub pTabs_ItemAdded(item As BaseItem) Handles pTabs.ItemAdded
            AddHandler item.Changed, AddressOf Tab_Changed
            BuildStrip()
            ShowSelectedPanel()
        End Sub

        Private Sub pTabs_Clearing() Handles pTabs.Clearing
            SelectedTab = Nothing
        End Sub

        ''' <summary>Takes the tab's panel away, selects a neighbour if it was selected, then raises TabRemoved.</summary>
        Private Sub pTabs_ItemRemoved(item As BaseItem, index As Integer) Handles pTabs.ItemRemoved
            RemoveHandler item.Changed, AddressOf Tab_Changed
            Dim tab As SuperTabItem = CType(item, SuperTabItem)
            If tab.AttachedControl IsNot Nothing AndAlso Controls.Contains(tab.AttachedControl) Then Controls.Remove(tab.AttachedControl)
            If tab Is pSelectedTab Then
                If pTabs.Count = 0 Then
                    SelectedTab = Nothing
                Else
                    SelectedTab = CType(pTabs(Math.Min(index, pTabs.Count - 1)), SuperTabItem)
                End If
            End If
            BuildStrip()
            RaiseEvent TabRemoved(Me, New SuperTabStripTabRemovedEventArgs)
        End Sub

        Private Sub Tab_Changed(sender As Object, e As EventArgs)
            BuildStrip()
            ShowSelectedPanel()
        End Sub

        Private Sub pTabs_Moved() Handles pTabs.Moved
            BuildStrip()
        End Sub

        Private Sub pControlBox_Changed(sender As Object, e As EventArgs) Handles pControlBox.Changed
            BuildStrip()
        End Sub
#End Region

#Region "Strip and panels"
        ''' <summary>One button per tab, each followed by its close box unless the ControlBox is hidden.</summary>
        ''' <remarks>Called from the buttons' own handlers too, so the old buttons are disposed later.</remarks>
        Private Sub BuildStrip()
            Dim old As List(Of Control) = pStrip.Controls.Cast(Of Control).ToList
            pStrip.Controls.Clear()
            If IsHandleCreated Then
                BeginInvoke(New MethodInvoker(Sub() old.ForEach(Sub(c) c.Dispose())))
            Else
                old.ForEach(Sub(c) c.Dispose())
            End If
            For Each it As BaseItem In pTabs
                Dim tab As SuperTabItem = CType(it, SuperTabItem)
                Dim btn As New Button With {.Text = tab.Text, .Image = tab.Image, .Tag = tab, .AutoSize = True,
                                            .FlatStyle = FlatStyle.Flat, .Height = 24, .Margin = New Padding(2, 2, 0, 0),
                                            .TextImageRelation = TextImageRelation.ImageBeforeText}
                AddHandler btn.MouseDown, AddressOf TabButton_MouseDown
                AddHandler btn.MouseUp, AddressOf TabButton_MouseUp
                pStrip.Controls.Add(btn)
                If pControlBox.Visible AndAlso pControlBox.CloseBox.Visible Then
                    Dim close As New Button With {.Name = "CloseBox", .Text = "x", .Tag = tab, .Size = New Size(20, 24), .FlatStyle = FlatStyle.Flat,
                                                  .Margin = New Padding(0, 2, 2, 0)}
                    AddHandler close.Click, AddressOf CloseBox_Click
                    pStrip.Controls.Add(close)
                End If
            Next
            ShowSelectedTab()
        End Sub

        ''' <summary>The selected tab's buttons are light and use SelectedTabFont, the others TabFont.</summary>
        Private Sub ShowSelectedTab()
            For Each c As Control In pStrip.Controls
                Dim selected As Boolean = c.Tag Is pSelectedTab
                c.BackColor = If(selected, SystemColors.Window, SystemColors.Control)
                If c.Name <> "CloseBox" Then c.Font = If(selected, SelectedTabFont, TabFont)
            Next
        End Sub

        Private Sub ShowSelectedPanel()
            For Each c As Control In Controls
                If TypeOf c Is SuperTabControlPanel Then
                    c.Visible = pSelectedTab IsNot Nothing AndAlso pSelectedTab.AttachedControl Is c
                End If
            Next
        End Sub

        Private Sub TabButton_MouseDown(sender As Object, e As MouseEventArgs)
            If e.Button <> MouseButtons.Left Then Exit Sub
            pDragTab = CType(CType(sender, Control).Tag, SuperTabItem)
            SelectedTab = pDragTab
        End Sub

        ''' <summary>A tab dropped on another tab takes that tab's place.</summary>
        Private Sub TabButton_MouseUp(sender As Object, e As MouseEventArgs)
            Dim dragged As SuperTabItem = pDragTab
            pDragTab = Nothing
            If dragged Is Nothing OrElse Not ReorderTabsEnabled OrElse Not pTabs.Contains(dragged) Then Exit Sub
            Dim target As Control = pStrip.GetChildAtPoint(pStrip.PointToClient(CType(sender, Control).PointToScreen(e.Location)))
            If target Is Nothing OrElse Not TypeOf target.Tag Is SuperTabItem OrElse target.Tag Is dragged Then Exit Sub
            pTabs.Move(dragged, pTabs.IndexOf(CType(target.Tag, SuperTabItem)))
        End Sub

        Private Sub CloseBox_Click(sender As Object, e As EventArgs)
            ' A click removes the tab at once. There is no cancellable closing event first,
            ' whereas DotNetBar's SuperTabControl raises one before it removes a tab.
            pTabs.Remove(CType(CType(sender, Control).Tag, SuperTabItem))
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            pStrip.SendToBack()
            ShowSelectedPanel()
        End Sub
#End Region
    End Class

End Namespace
