' Stand-in for DevComponents.DotNetBar's LabelX, ButtonX and Controls.CheckBoxX, built on WinForms'
' Label, Button and CheckBox. CheckBoxX with CheckBoxStyle RadioButton is exclusive within its parent.

Namespace DevComponents.DotNetBar

    ''' <summary>A Label; DotNetBar text markup such as &lt;br /&gt; is shown as it is.</summary>
    Public Class LabelX
        Inherits Label

        Private ReadOnly pBackgroundStyle As New ElementStyle

        Public ReadOnly Property BackgroundStyle As ElementStyle
            Get
                Return pBackgroundStyle
            End Get
        End Property
    End Class

    Public Class ButtonX
        Inherits Button

        Public Property ColorTable As eButtonColor
        Public Property Style As eDotNetBarStyle
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Controls

    Public Class CheckBoxX
        Inherits CheckBox

        Private ReadOnly pBackgroundStyle As New ElementStyle
        Private pCheckBoxStyle As eCheckBoxStyle

        Public Property CheckValue As Object
        Public Property Style As eDotNetBarStyle

        Public ReadOnly Property BackgroundStyle As ElementStyle
            Get
                Return pBackgroundStyle
            End Get
        End Property

        ''' <summary>RadioButton: a click only checks, and checking unchecks the parent's other radio CheckBoxX.</summary>
        Public Property CheckBoxStyle As eCheckBoxStyle
            Get
                Return pCheckBoxStyle
            End Get
            Set(value As eCheckBoxStyle)
                pCheckBoxStyle = value
                AutoCheck = value <> eCheckBoxStyle.RadioButton
            End Set
        End Property

        Protected Overrides Sub OnClick(e As EventArgs)
            If pCheckBoxStyle = eCheckBoxStyle.RadioButton Then Checked = True
            MyBase.OnClick(e)
        End Sub

        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            If pCheckBoxStyle = eCheckBoxStyle.RadioButton AndAlso Checked AndAlso Parent IsNot Nothing Then
                For Each c As Control In Parent.Controls
                    Dim other As CheckBoxX = TryCast(c, CheckBoxX)
                    If other IsNot Nothing AndAlso other IsNot Me AndAlso other.CheckBoxStyle = eCheckBoxStyle.RadioButton Then other.Checked = False
                Next
            End If
            MyBase.OnCheckedChanged(e)
        End Sub
    End Class

End Namespace
