' Stand-in for Syncfusion.Windows.Forms.Edit's EditControl (a code editor), built on a read-only
' multi-line WinForms TextBox that shows Text. The language, configuration and status-bar settings
' are only held; there is no syntax colouring.

Imports System.ComponentModel

Namespace Syncfusion.Windows.Forms.Edit.Enums

    Public Enum KnownLanguages
        Text
        SQL
    End Enum

End Namespace

Namespace Syncfusion.Windows.Forms.Edit.Implementation.Config

    ''' <summary>The editor's language configuration; only held.</summary>
    Public Class Config
    End Class

End Namespace

Namespace Syncfusion.Windows.Forms.Edit

    Public Class StatusPanelSettings
        Public Property MinWidth As Integer
    End Class

    Public Class TextPanelSettings
        Public Property AutoSize As StatusBarPanelAutoSize
    End Class

    Public Class StatusBarSettings
        Private ReadOnly pStatusPanel As New StatusPanelSettings
        Private ReadOnly pTextPanel As New TextPanelSettings

        Public ReadOnly Property StatusPanel As StatusPanelSettings
            Get
                Return pStatusPanel
            End Get
        End Property

        Public ReadOnly Property TextPanel As TextPanelSettings
            Get
                Return pTextPanel
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Unlike Syncfusion's EditControl, which draws its own editing area with line numbers and
    ''' syntax colouring, this stub is a plain TextBox, so LineNumbersFont,
    ''' IndicatorMarginBackColor, CodeSnipptSize and ScrollPosition are only stored and change
    ''' nothing on screen.
    ''' </summary>
    Public Class EditControl
        Inherits TextBox
        Implements ISupportInitialize

        Private ReadOnly pStatusBarSettings As New StatusBarSettings

        Public Property Configurator As Implementation.Config.Config
        Public Property CodeSnipptSize As Size
        Public Property IndicatorMarginBackColor As Color
        Public Property LineNumbersFont As Font
        Public Shadows Property RenderRightToLeft As Boolean
        Public Property SaveOnClose As Boolean = True
        Public Property ScrollPosition As Point
        Public Property VisualColumn As Integer

        Public Sub New()
            Multiline = True
            Me.ReadOnly = True
            WordWrap = False
            ScrollBars = ScrollBars.Both
            BackColor = SystemColors.Window
            Font = New Font(FontFamily.GenericMonospace, 9.0!)
        End Sub

        Public ReadOnly Property StatusBarSettings As StatusBarSettings
            Get
                Return pStatusBarSettings
            End Get
        End Property

        ''' <summary>Sets the language for syntax colouring, which the stand-in does not draw.</summary>
        Public Sub ApplyConfiguration(language As Enums.KnownLanguages)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
