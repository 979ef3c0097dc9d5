Namespace BrareNex.Libraries

    ''' <summary>Tells the user about an exception.</summary>
    Public NotInheritable Class ErrorBox

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Shows the exception's message, and those of its inner exceptions, in a modal error
        ''' message box titled Title. Owner may be Nothing.
        ''' </summary>
        Public Shared Sub Show(ByVal ex As Exception, ByVal Title As String, ByVal Owner As IWin32Window)
            Dim Msg As String = ex.Message
            Dim Inner As Exception = ex.InnerException
            While Inner IsNot Nothing
                Msg &= vbCrLf & vbCrLf & Inner.Message
                Inner = Inner.InnerException
            End While
            MessageBox.Show(Owner, Msg, Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub

    End Class

End Namespace
