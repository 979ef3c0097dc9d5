Imports System.Reflection

''' <summary>
''' What a user does in a test: clicks a ribbon or menu item, answers the message boxes and
''' other modal forms the program opens by clicking their buttons (typing the file name into a
''' save file dialog), and closes forms. Where a test cannot click (the open file dialogs), it
''' calls the main window's method behind the click.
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
        Ticking(Action,
            Sub()
                For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
                    If Not frm.Modal OrElse Pending.Count = 0 Then Continue For
                    Dim btn As Button = FindButton(frm, Pending.Peek)
                    If btn Is Nothing Then Continue For
                    Pending.Dequeue()
                    Seen.Add(frm.Text)
                    btn.PerformClick()
                Next
            End Sub)
        Return Seen
    End Function

    ''' <summary>
    ''' Runs Action while a timer runs Tick every 50 ms: Tick can answer the modal forms Action
    ''' opens, as their message loops run it.
    ''' </summary>
    Public Sub Ticking(ByVal Action As Action, ByVal Tick As Action)
        Using tmr As New Timer With {.Interval = 50}
            AddHandler tmr.Tick, Sub() Tick()
            tmr.Start()
            Action()
        End Using
    End Sub

    ''' <summary>
    ''' Runs Action, typing Filename into each save file dialog that opens and clicking its Save
    ''' button, while Answering clicks Answers in the other modal forms.
    ''' </summary>
    Public Function SavingAs(ByVal Filename As String, ByVal Action As Action, ByVal ParamArray Answers() As String) As List(Of String)
        Dim Seen As List(Of String) = Nothing
        Ticking(Sub() Seen = Answering(Action, Answers),
            Sub()
                For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
                    ' The file name box is the one plain, editable combo box of the dialog.
                    Dim cbo As ComboBox = frm.Controls.OfType(Of ComboBox).FirstOrDefault(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                    Dim btn As Button = frm.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Save")
                    If Not frm.Modal OrElse Not frm.Visible OrElse cbo Is Nothing OrElse btn Is Nothing Then Continue For
                    cbo.Text = Filename
                    btn.PerformClick()
                Next
            End Sub)
        Return Seen
    End Function

    ''' <summary>Clicks the item and returns the one open form of type T it showed.</summary>
    Public Function ClickOpening(Of T As Form)(ByVal Item As DevComponents.DotNetBar.BaseItem) As T
        ClickItem(Item)
        Return Application.OpenForms.OfType(Of T).Single
    End Function

    ''' <summary>Closes the form unless it has closed itself.</summary>
    Public Sub CloseForm(ByVal frm As Form)
        If Not frm.IsDisposed Then frm.Close()
    End Sub

    ''' <summary>
    ''' Calls a private method of the main window, for the jobs whose dialogs a test cannot answer
    ''' (the open file dialogs) and for the steps the program takes behind them.
    ''' </summary>
    Public Sub CallPrivate(ByVal frm As SolsaDex.DataManager, ByVal Name As String, ByVal ParamArray Args() As Object)
        GetType(SolsaDex.DataManager).GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Args)
    End Sub

    ''' <summary>A new project read from the XML file, as the File menu's "From XML File" does.</summary>
    Public Sub OpenXmlProject(ByVal frm As SolsaDex.DataManager, ByVal Filename As String)
        CallPrivate(frm, "NewProject_FromXML", Filename)
    End Sub

    Private Function FindButton(ByVal Parent As Control, ByVal Caption As String) As Button
        For Each c As Control In Parent.Controls
            If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = Caption Then Return CType(c, Button)
            Dim Found As Button = FindButton(c, Caption)
            If Found IsNot Nothing Then Return Found
        Next
        Return Nothing
    End Function

End Module
