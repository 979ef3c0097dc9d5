' Stand-in for DevComponents.DotNetBar's ribbon (Office2007RibbonForm, RibbonControl, RibbonTabItem,
' RibbonPanel, RibbonBar) and StyleManager, built on WinForms' Form, Panel and ToolStrip.
' The ribbon's top line is a tool strip with the File menu, the quick access items and one
' button per ribbon tab; clicking a tab shows its panel, whose ribbon bars show their items.

Imports System.ComponentModel

Namespace DevComponents.DotNetBar

    ''' <summary>The form that holds a ribbon; a plain Form here.</summary>
    Public Class Office2007RibbonForm
        Inherits Form
    End Class

    ''' <summary>The ribbon's texts for its own menus and dialogs; only held.</summary>
    Public Class RibbonSystemText
        Public Property MaximizeRibbonText As String = ""
        Public Property MinimizeRibbonText As String = ""
        Public Property QatAddItemText As String = ""
        Public Property QatCustomizeMenuLabel As String = ""
        Public Property QatCustomizeText As String = ""
        Public Property QatDialogAddButton As String = ""
        Public Property QatDialogCancelButton As String = ""
        Public Property QatDialogCaption As String = ""
        Public Property QatDialogCategoriesLabel As String = ""
        Public Property QatDialogOkButton As String = ""
        Public Property QatDialogPlacementCheckbox As String = ""
        Public Property QatDialogRemoveButton As String = ""
        Public Property QatPlaceAboveRibbonText As String = ""
        Public Property QatPlaceBelowRibbonText As String = ""
        Public Property QatRemoveItemText As String = ""
    End Class

    Public Class RibbonControl
        Inherits Control

        Private ReadOnly pStrip As New ToolStrip With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden}
        Private WithEvents pItems As New SubItemsCollection
        Private WithEvents pQuickToolbarItems As New SubItemsCollection
        Private ReadOnly pBackgroundStyle As New ElementStyle
        Private ReadOnly pSystemText As New RibbonSystemText
        Private pBuilt As Boolean

        ''' <summary>
        ''' CaptionVisible, KeyTipsFont, Style and TabGroupHeight are only stored here, and nothing
        ''' reads them. In DotNetBar's RibbonControl they change what the ribbon draws, such as
        ''' whether the form's caption is shown inside the ribbon.
        ''' </summary>
        Public Property CaptionVisible As Boolean
        Public Property KeyTipsFont As Font
        Public Property Style As eDotNetBarStyle
        Public Property TabGroupHeight As Integer

        Public Sub New()
            Controls.Add(pStrip)
        End Sub

        ''' <summary>The File button and the ribbon tabs, in the order shown.</summary>
        Public ReadOnly Property Items As SubItemsCollection
            Get
                Return pItems
            End Get
        End Property

        Public ReadOnly Property QuickToolbarItems As SubItemsCollection
            Get
                Return pQuickToolbarItems
            End Get
        End Property

        Public ReadOnly Property BackgroundStyle As ElementStyle
            Get
                Return pBackgroundStyle
            End Get
        End Property

        Public ReadOnly Property SystemText As RibbonSystemText
            Get
                Return pSystemText
            End Get
        End Property

        ''' <summary>Checks the given tab and unchecks the others (each shows or hides its panel).</summary>
        Friend Sub SelectTab(tab As RibbonTabItem)
            For Each it As BaseItem In pItems
                Dim other As RibbonTabItem = TryCast(it, RibbonTabItem)
                If other IsNot Nothing AndAlso other IsNot tab AndAlso other.Checked Then other.Checked = False
            Next
        End Sub

        Private Sub pItems_ItemAdded(item As BaseItem) Handles pItems.ItemAdded
            If TypeOf item Is RibbonTabItem Then DirectCast(item, RibbonTabItem).Ribbon = Me
            If pBuilt Then BuildStrip()
        End Sub

        Private Sub Items_Changed() Handles pItems.ItemRemoved, pItems.Moved, pQuickToolbarItems.ItemAdded, pQuickToolbarItems.ItemRemoved
            If pBuilt Then BuildStrip()
        End Sub

        ''' <summary>File menu, quick access items, then one button per tab.</summary>
        Private Sub BuildStrip()
            pBuilt = True
            pStrip.Items.Clear()
            Dim tabs As New List(Of ToolStripItem)
            For Each it As BaseItem In pItems
                If TypeOf it Is RibbonTabItem Then
                    tabs.Add(it.CreateStripItem())
                Else
                    pStrip.Items.Add(it.CreateStripItem())
                End If
            Next
            For Each it As BaseItem In pQuickToolbarItems
                pStrip.Items.Add(it.CreateStripItem())
            Next
            pStrip.Items.Add(New ToolStripSeparator)
            pStrip.Items.AddRange(tabs.ToArray)
        End Sub

        Protected Overrides Sub OnCreateControl()
            BuildStrip()
            MyBase.OnCreateControl()
        End Sub

        ''' <summary>Keeps the strip docked first, so the panels fill the space under it.</summary>
        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            pStrip.SendToBack()
        End Sub
    End Class

    ''' <summary>A ribbon tab: checking it shows its Panel and hides the other tabs' panels.</summary>
    Public Class RibbonTabItem
        Inherits BaseItem

        Private pChecked As Boolean
        Private pPanel As RibbonPanel

        Friend Property Ribbon As RibbonControl

        Public Property Checked As Boolean
            Get
                Return pChecked
            End Get
            Set(value As Boolean)
                pChecked = value
                If value AndAlso Ribbon IsNot Nothing Then Ribbon.SelectTab(Me)
                If pPanel IsNot Nothing Then pPanel.Visible = value
                OnChanged()
            End Set
        End Property

        Public Property Panel As RibbonPanel
            Get
                Return pPanel
            End Get
            Set(value As RibbonPanel)
                pPanel = value
                If pPanel IsNot Nothing Then pPanel.Visible = pChecked
            End Set
        End Property

        Friend Overrides Function CreateStripItem() As ToolStripItem
            Dim b As New ToolStripButton(Text) With {.Checked = Checked, .Visible = Visible}
            AddHandler b.Click, Sub()
                                    Checked = True
                                    OnClick()
                                End Sub
            AddHandler Changed, Sub()
                                    b.Text = Text
                                    b.Checked = Checked
                                    b.Visible = Visible
                                End Sub
            Return b
        End Function
    End Class

    ''' <summary>The page of a ribbon tab; holds ribbon bars.</summary>
    Public Class RibbonPanel
        Inherits Panel

        Private ReadOnly pStyle As New ElementStyle
        Private ReadOnly pStyleMouseDown As New ElementStyle
        Private ReadOnly pStyleMouseOver As New ElementStyle

        ''' <summary>
        ''' ColorSchemeStyle and the three ElementStyle properties below are only held, so the panel
        ''' keeps the plain WinForms Panel look. DotNetBar's RibbonPanel paints itself from these
        ''' settings.
        ''' </summary>
        Public Property ColorSchemeStyle As eDotNetBarStyle

        Public ReadOnly Property Style As ElementStyle
            Get
                Return pStyle
            End Get
        End Property

        Public ReadOnly Property StyleMouseDown As ElementStyle
            Get
                Return pStyleMouseDown
            End Get
        End Property

        Public ReadOnly Property StyleMouseOver As ElementStyle
            Get
                Return pStyleMouseOver
            End Get
        End Property
    End Class

    ''' <summary>A group of ribbon items with its Text as title underneath; widens to fit its items.</summary>
    Public Class RibbonBar
        Inherits Control

        Private ReadOnly pStrip As New ToolStrip With {.Dock = DockStyle.Fill, .GripStyle = ToolStripGripStyle.Hidden,
                                                       .ImageScalingSize = New Size(32, 32), .CanOverflow = False}
        Private ReadOnly pTitle As New Label With {.Dock = DockStyle.Bottom, .Height = 16, .ForeColor = SystemColors.GrayText,
                                                   .TextAlign = ContentAlignment.MiddleCenter}
        Private WithEvents pItems As New SubItemsCollection
        Private ReadOnly pBackgroundStyle As New ElementStyle
        Private ReadOnly pBackgroundMouseOverStyle As New ElementStyle
        Private ReadOnly pTitleStyle As New ElementStyle
        Private ReadOnly pTitleStyleMouseOver As New ElementStyle
        Private pBuilt As Boolean

        ''' <summary>
        ''' AutoOverflowEnabled, ContainerControlProcessDialogKey, LicenseKey and Style are only
        ''' stored here. The bar never collapses when the ribbon runs out of room, which DotNetBar's
        ''' RibbonBar does when AutoOverflowEnabled is set.
        ''' </summary>
        Public Property AutoOverflowEnabled As Boolean
        Public Property ContainerControlProcessDialogKey As Boolean
        Public Property LicenseKey As String = ""
        Public Property Style As eDotNetBarStyle

        Public Sub New()
            pStrip.Font = Font
            Controls.Add(pStrip)
            Controls.Add(pTitle)
        End Sub

        Public ReadOnly Property Items As SubItemsCollection
            Get
                Return pItems
            End Get
        End Property

        Public ReadOnly Property BackgroundStyle As ElementStyle
            Get
                Return pBackgroundStyle
            End Get
        End Property

        Public ReadOnly Property BackgroundMouseOverStyle As ElementStyle
            Get
                Return pBackgroundMouseOverStyle
            End Get
        End Property

        Public ReadOnly Property TitleStyle As ElementStyle
            Get
                Return pTitleStyle
            End Get
        End Property

        Public ReadOnly Property TitleStyleMouseOver As ElementStyle
            Get
                Return pTitleStyleMouseOver
            End Get
        End Property

        Private Sub pItems_Changed() Handles pItems.ItemAdded, pItems.ItemRemoved, pItems.Moved
            If pBuilt Then BuildItems()
        End Sub

        Private Sub BuildItems()
            pBuilt = True
            pStrip.Items.Clear()
            For Each it As BaseItem In pItems
                If it.BeginGroup AndAlso pStrip.Items.Count > 0 Then pStrip.Items.Add(New ToolStripSeparator)
                pStrip.Items.Add(it.CreateStripItem())
            Next
            Width = Math.Max(Width, pStrip.PreferredSize.Width + 4)
        End Sub

        Protected Overrides Sub OnCreateControl()
            BuildItems()
            MyBase.OnCreateControl()
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            pStrip.Font = Font
            MyBase.OnFontChanged(e)
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            pTitle.Text = Text
            MyBase.OnTextChanged(e)
        End Sub
    End Class

    ''' <summary>Sets the colour scheme of the DotNetBar controls; the stand-in only holds it.</summary>
    Public Class StyleManager
        Inherits Component

        Public Property ManagerStyle As eStyle
        Public Property MetroColorParameters As Metro.ColorTables.MetroColorGeneratorParameters

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Metro.ColorTables

    ''' <summary>The two colours a Metro colour scheme is made from, which the stand-in does not draw.</summary>
    Public Class MetroColorGeneratorParameters
        ''' <summary>
        ''' Both colours are ignored here. In DotNetBar the parameters keep them as CanvasColor and
        ''' BaseColor, and the Metro colour tables are generated from them.
        ''' </summary>
        Public Sub New(canvasColor As Color, baseColor As Color)
        End Sub
    End Class

End Namespace
