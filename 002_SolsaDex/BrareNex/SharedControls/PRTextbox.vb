Imports System.ComponentModel

Namespace BrareNex.SharedControls

    ''' <summary>
    ''' A TextBox that remembers the value it was given (SetValue) and tells whether the text has
    ''' changed since, with a grey hint (WatermarkText) shown while it is empty.
    ''' </summary>
    Public Class PRTextbox
        Inherits TextBox
        Implements ISupportInitialize

        Private mSetValue As String = ""
        Private mWatermarkText As String = ""

        ''' <summary>Any value the owner wants to keep with the box; not shown.</summary>
        <Browsable(False), DefaultValue(CStr(Nothing))> _
        Public Property HiddenValue As Object = Nothing

        ''' <summary>The grey hint drawn while the box is empty and has no focus.</summary>
        <DefaultValue("")> _
        Public Property WatermarkText As String
            Get
                Return mWatermarkText
            End Get
            Set(ByVal value As String)
                mWatermarkText = If(value, "")
                Invalidate()
            End Set
        End Property

        ''' <summary>Sets the text and records it as the unchanged value.</summary>
        Public Sub SetValue(ByVal Value As String)
            Text = Value
            mSetValue = Text
        End Sub

        ''' <summary>True when the text differs from the last value given to SetValue.</summary>
        <Browsable(False)> _
        Public ReadOnly Property HasChanged As Boolean
            Get
                Return Text <> mSetValue
            End Get
        End Property

        Protected Overrides Sub WndProc(ByRef m As Message)
            MyBase.WndProc(m)
            Const WM_PAINT As Integer = &HF
            If m.Msg = WM_PAINT AndAlso mWatermarkText <> "" AndAlso TextLength = 0 AndAlso Not Focused Then
                Using g As Graphics = CreateGraphics()
                    TextRenderer.DrawText(g, mWatermarkText, Font, New Rectangle(1, 1, ClientSize.Width - 2, ClientSize.Height - 2), SystemColors.GrayText, TextFormatFlags.Left Or TextFormatFlags.Top)
                End Using
            End If
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
