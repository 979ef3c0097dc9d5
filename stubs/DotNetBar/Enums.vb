' Stand-in for DevComponents.DotNetBar (enums and style holders): only the values the program
' uses. Apart from eCheckBoxStyle, eItemAlignment and eOrientation they only hold a setting.

Namespace DevComponents.DotNetBar

    Public Enum eCornerType
        Square
    End Enum

    Public Enum eDotNetBarStyle
        StyleManagerControlled
        Office2003
        Office2010
    End Enum

    Public Enum eImagePosition
        Left
        Top
    End Enum

    Public Enum eButtonStyle
        [Default]
        TextOnlyAlways
    End Enum

    Public Enum eHotTrackingStyle
        [Default]
        Image
    End Enum

    Public Enum eOrientation
        Horizontal
        Vertical
    End Enum

    Public Enum eVerticalItemsAlignment
        Top
        Middle
    End Enum

    Public Enum eItemAlignment
        Near
        Far
    End Enum

    Public Enum eStyle
        Metro
    End Enum

    Public Enum eButtonColor
        BlueWithBackground
        OrangeWithBackground
    End Enum

    Public Enum eCheckBoxStyle
        CheckBox
        RadioButton
    End Enum

    Public Enum eSuperTabStyle
        [Default]
        VisualStudio2008Dock
    End Enum

    ''' <summary>Style settings of an element; the stand-in only holds the corner type.</summary>
    Public Class ElementStyle
        Public Property CornerType As eCornerType
    End Class

End Namespace
