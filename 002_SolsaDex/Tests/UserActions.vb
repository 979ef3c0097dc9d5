Imports System.Linq
Imports System.Reflection

''' <summary>
''' What a user does in a test: clicks a ribbon or menu item, and answers the message boxes and
''' other modal forms the program opens by clicking their buttons.
''' </summary>
Friend Module UserActions

    ''' <summary>
    ''' Clicks a ribbon, menu or context-menu item: its Click reaches the handlers the program
    ''' joined to it.
    ''' </summary>
    Public Sub ClickItem(ByVal Item As DevComponents.DotNetBar.BaseItem)
        GetType(DevComponents.DotNetBar.BaseItem).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Item, Nothing)
    End Sub

    ''' <summary>
    ''' Runs Action while a timer answers each modal form that opens with the next of Answers (the
    ''' caption of the button to click, without '&amp;'). Returns the caption of each answered form,
    ''' in order.
    ''' </summary>
    Public Function Answering(ByVal Action As Action, ByVal ParamArray Answers() As String) As List(Of String)
        Dim Seen As New List(Of String)
        Dim Pending As New Queue(Of String)(Answers)
        Using tmr As New Timer With {.Interval = 50}
            AddHandler tmr.Tick,
                Sub()
                    For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
                        If Not frm.Modal OrElse Pending.Count = 0 Then Continue For
                        Dim btn As Button = FindButton(frm, Pending.Peek)
                        If btn Is Nothing Then Continue For
                        Pending.Dequeue()
                        Seen.Add(frm.Text)
                        btn.PerformClick()
                    Next
                End Sub
            tmr.Start()
            Action()
        End Using
        Return Seen
    End Function

    Private Function FindButton(ByVal Parent As Control, ByVal Caption As String) As Button
        For Each c As Control In Parent.Controls
            If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = Caption Then Return CType(c, Button)
            Dim Found As Button = FindButton(c, Caption)
            If Found IsNot Nothing Then Return Found
        Next
        Return Nothing
    End Function

End Module
