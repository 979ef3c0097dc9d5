Imports System.ComponentModel

Namespace BrareNex.SharedControls

    ''' <summary>
    ''' A dialog's command button. ButtonType gives the caption, unless Text is set to something
    ''' else than "". It starts at the standard 90 x 28 size.
    ''' </summary>
    Public Class DialogButton
        Inherits Button

        Public Enum ButtonTypeEnum
            buttonOk
            buttonCancel
            Save
            Close
            Apply
            Back
        End Enum

        Private Const StdWidth As Integer = 90
        Private Const StdHeight As Integer = 28

        Private mButtonType As ButtonTypeEnum = ButtonTypeEnum.buttonOk
        Private mText As String = ""

        Public Sub New()
            MyBase.New()
            MyBase.Text = Caption(mButtonType)
            Size = New Size(StdWidth, StdHeight)
        End Sub

        Private Shared Function Caption(ByVal Type As ButtonTypeEnum) As String
            Select Case Type
                Case ButtonTypeEnum.buttonOk : Return "OK"
                Case ButtonTypeEnum.buttonCancel : Return "Cancel"
                Case ButtonTypeEnum.Save : Return "Save"
                Case ButtonTypeEnum.Close : Return "Close"
                Case ButtonTypeEnum.Apply : Return "Apply"
                Case Else : Return "Back"
            End Select
        End Function

        <DefaultValue(GetType(ButtonTypeEnum), "buttonOk")> _
        Public Property ButtonType As ButtonTypeEnum
            Get
                Return mButtonType
            End Get
            Set(ByVal value As ButtonTypeEnum)
                mButtonType = value
                If mText = "" Then MyBase.Text = Caption(value)
            End Set
        End Property

        ''' <summary>The caption; "" gives the caption of the ButtonType.</summary>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                mText = If(value, "")
                MyBase.Text = If(mText = "", Caption(mButtonType), mText)
            End Set
        End Property

        ''' <summary>Held only: the forms give each button its size.</summary>
        <DefaultValue(False)> _
        Public Property AllowResize As Boolean = False

    End Class

End Namespace
