' Stand-in for ComponentFactory.Krypton.Toolkit's KryptonHeaderGroup, built on WinForms' Label and
' Panel: a heading line (ValuesPrimary.Heading) over an inner Panel that holds the group's controls.

Imports System.ComponentModel

Namespace ComponentFactory.Krypton.Toolkit

    Public Enum HeaderStyle
        Primary
        DockInactive
    End Enum

    ''' <summary>The texts of a header; Heading is shown.</summary>
    Public Class HeaderGroupValues
        Private pHeading As String = ""

        Friend Event Changed As EventHandler

        Public Property Image As Image

        Public Property Heading As String
            Get
                Return pHeading
            End Get
            Set(value As String)
                pHeading = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    ''' <summary>The inner panel of a header group.</summary>
    Public Class HeaderGroupPanel
        Inherits Panel
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class KryptonHeaderGroup
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly pPanel As New HeaderGroupPanel With {.Dock = DockStyle.Fill}
        Private ReadOnly pHeader As New Label With {.Dock = DockStyle.Top, .Height = 22, .Padding = New Padding(4, 0, 0, 0),
                                                    .TextAlign = ContentAlignment.MiddleLeft,
                                                    .BackColor = SystemColors.ControlDark, .ForeColor = SystemColors.ControlLightLight}
        Private WithEvents pValuesPrimary As New HeaderGroupValues

        Public Property HeaderStylePrimary As HeaderStyle
        Public Property HeaderVisibleSecondary As Boolean = True

        Public Sub New()
            pHeader.Font = New Font(pHeader.Font, FontStyle.Bold)
            ' The header is added last so it is docked first, above the panel.
            Controls.Add(pPanel)
            Controls.Add(pHeader)
        End Sub

        ''' <summary>Holds the group's controls, under the heading.</summary>
        Public ReadOnly Property Panel As HeaderGroupPanel
            Get
                Return pPanel
            End Get
        End Property

        Public ReadOnly Property ValuesPrimary As HeaderGroupValues
            Get
                Return pValuesPrimary
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>
        ''' The panel takes the new size at once, even while layout is suspended, so the controls a
        ''' designer anchors to its right or bottom keep their distance to that edge.
        ''' </summary>
        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            pPanel.SetBounds(0, pHeader.Height, ClientSize.Width, Math.Max(ClientSize.Height - pHeader.Height, 0))
        End Sub

        Private Sub pValuesPrimary_Changed(sender As Object, e As EventArgs) Handles pValuesPrimary.Changed
            pHeader.Text = pValuesPrimary.Heading
        End Sub
    End Class

End Namespace
