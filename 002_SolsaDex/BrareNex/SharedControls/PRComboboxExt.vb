Imports System.ComponentModel

Namespace BrareNex.SharedControls

    ''' <summary>
    ''' A combo box with a button beside it; a click on the button raises ButtonClicked (and shows
    ''' ButtonContextMenu when one is set). With DropDownStyle DropDown the text may be typed.
    ''' </summary>
    <DefaultEvent("ButtonClicked")> _
    Public Class PRComboboxExt
        Inherits UserControl
        Implements ISupportInitialize

        ''' <summary>
        ''' The inner pick box fills the control and holds the entries, the pick and the text; the
        ''' properties below pass straight through to it, so the control keeps no copy of them.
        ''' </summary>
        Private WithEvents cboList As New PRCombobox
        ''' <summary>
        ''' The button is docked to one side and skipped by Tab (TabStop False), so tabbing reaches
        ''' the list part only.
        ''' </summary>
        Private WithEvents btnAction As New Button

        Public Event ButtonClicked(ByVal sender As Object, ByVal e As EventArgs)

        Public Sub New()
            MyBase.New()
            btnAction.Width = 24
            btnAction.Padding = Padding.Empty
            ' A 7-point font in the button's own font family keeps "..." inside the 24-pixel-wide
            ' button.
            btnAction.Font = New Font(btnAction.Font.FontFamily, 7)
            btnAction.Dock = DockStyle.Left
            btnAction.Text = "..."
            btnAction.TabStop = False
            cboList.Dock = DockStyle.Fill
            ' The list is added before the button because docking lays out the control added last
            ' first: the button takes its edge and the Fill list gets what is left.
            Controls.Add(cboList)
            Controls.Add(btnAction)
            ' The control's height follows the inner box, whose height comes from its font;
            ' OnFontChanged sets it again.
            Height = cboList.Height
        End Sub

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property Items As ComboItemCollection
            Get
                Return cboList.Items
            End Get
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property SelectedIndex As Integer
            Get
                Return cboList.SelectedIndex
            End Get
            Set(ByVal value As Integer)
                ' -1 clears the pick; an index outside the entries is rejected by the inner box.
                cboList.SelectedIndex = value
            End Set
        End Property

        ''' <summary>The picked or typed text.</summary>
        <Browsable(True), EditorBrowsable(EditorBrowsableState.Always)> _
        Public Overrides Property Text As String
            Get
                Return cboList.Text
            End Get
            Set(ByVal value As String)
                cboList.Text = value
            End Set
        End Property

        ''' <summary>
        ''' PRCombobox starts as DropDownList, so typed text needs DropDown to be set here.
        ''' </summary>
        Public Property DropDownStyle As ComboBoxStyle
            Get
                Return cboList.DropDownStyle
            End Get
            Set(ByVal value As ComboBoxStyle)
                cboList.DropDownStyle = value
            End Set
        End Property

        ''' <summary>The side the button sits on: Left, or Right (Center counts as Right).</summary>
        Public Property ButtonAlign As HorizontalAlignment
            Get
                ' Read back from the dock side, so the value always matches where the button sits.
                Return If(btnAction.Dock = DockStyle.Left, HorizontalAlignment.Left, HorizontalAlignment.Right)
            End Get
            Set(ByVal value As HorizontalAlignment)
                btnAction.Dock = If(value = HorizontalAlignment.Left, DockStyle.Left, DockStyle.Right)
            End Set
        End Property

        ''' <summary>The button's picture; without one the button shows "...".</summary>
        Public Property ButtonImage As Image
            Get
                Return btnAction.Image
            End Get
            Set(ByVal value As Image)
                btnAction.Image = value
                ' Clearing the caption while a picture is set keeps "..." from being drawn over
                ' it; clearing the picture brings the caption back.
                btnAction.Text = If(value Is Nothing, "...", "")
            End Set
        End Property

        ''' <summary>A menu shown under the button when it is clicked.</summary>
        Public Property ButtonContextMenu As ContextMenuStrip = Nothing

        Private Sub btnAction_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAction.Click
            ' The event comes first so a handler can still set or fill ButtonContextMenu; the
            ' point (0, button height) puts the menu's top-left at the button's bottom-left
            ' corner.
            RaiseEvent ButtonClicked(Me, e)
            If ButtonContextMenu IsNot Nothing Then ButtonContextMenu.Show(btnAction, New Point(0, btnAction.Height))
        End Sub

        Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
            MyBase.OnFontChanged(e)
            ' The base call runs first so the inner box already has the new font, and with it its
            ' new height, before that height is copied.
            Height = cboList.Height
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
