Imports System.Reflection
Imports DevComponents.DotNetBar
Imports SolsaDex
Imports Xunit

''' <summary>
''' The sheet's grid as the user works in it: edits, Ctrl+0, the Del key and the "Grid Actions"
''' context menu, with the status bar's cell and count labels following.
''' </summary>
Public Class GridTests

    ''' <summary>The cells the user sees and types in: view cell (c, r) is grid cell (r + 1, c + 1).</summary>
    Private Shared Function View(ByVal grd As DataGrid) As DataGridView
        Return grd.grdData.Controls.OfType(Of DataGridView).Single
    End Function

    ''' <summary>
    ''' A key pressed in the grid, the way the message loop passes it: first as a command key,
    ''' then, if no command took it, as the view's KeyDown; a digit's character and the key's
    ''' release follow as the view's key messages.
    ''' </summary>
    Private Shared Sub Press(ByVal grd As DataGrid, ByVal Key As Keys)
        Dim vw As DataGridView = View(grd)
        Dim Code As New IntPtr(Key And Keys.KeyCode)
        Dim Args As Object() = {Message.Create(vw.Handle, &H100, Code, IntPtr.Zero), Key}
        If Not CBool(vw.GetType.GetMethod("ProcessCmdKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(vw, Args)) Then
            GetType(DataGridView).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(vw, New Object() {New KeyEventArgs(Key)})
        End If
        Dim KeyMessage As MethodInfo = GetType(DataGridView).GetMethod("ProcessKeyEventArgs", BindingFlags.NonPublic Or BindingFlags.Instance)
        If (Key And Keys.KeyCode) >= Keys.D0 AndAlso (Key And Keys.KeyCode) <= Keys.D9 Then
            KeyMessage.Invoke(vw, New Object() {Message.Create(vw.Handle, &H102, Code, IntPtr.Zero)})
        End If
        KeyMessage.Invoke(vw, New Object() {Message.Create(vw.Handle, &H101, Code, IntPtr.Zero)})
    End Sub

    ''' <summary>What the status bar shows: row, column and counts.</summary>
    Private Shared Function Status(ByVal grd As DataGrid) As String()
        Return {grd.lblRow.Text, grd.lblColumn.Text, grd.lblCounts.Text}
    End Function

    <Fact>
    Public Sub EditAndCtrl0_SetTheCellAndTheValueTheExportsWrite()
        Using frm As New DataManager
            frm.Show()
            Dim grd As DataGrid = LoadedGrid(frm)
            Dim vw As DataGridView = View(grd)

            vw.CurrentCell = vw(1, 1)
            vw.BeginEdit(True)
            vw.EditingControl.Text = "43"
            vw.EndEdit()
            Assert.Equal("43", grd.grdData.GetDataDisplay(2, 2))
            Assert.Equal("43", grd.grdData.GetUserData(2, 2))

            vw.CurrentCell = vw(1, 2)
            Press(grd, Keys.Control Or Keys.D0)
            Assert.False(vw.IsCurrentCellInEditMode)
            Assert.Equal(grd.DataSheet.NullDisplayText, grd.grdData.GetDataDisplay(3, 2))
            Assert.True(IsDBNull(grd.grdData.GetUserData(3, 2)))

            Assert.Equal({"Name,Age", "Ann,31", "Bob,43", "Cleo,", ""}, grd.GenerateCsv(","))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteRowColumnAndDelKey_RemoveThemAndTheLabelsFollow()
        Using frm As New DataManager
            frm.Show()
            Dim grd As DataGrid = LoadedGrid(frm)
            Dim vw As DataGridView = View(grd)
            Assert.Equal({"1", "[Name]", "3 Rows, 2 Columns"}, Status(grd))

            vw.CurrentCell = vw(1, 1)
            Assert.Equal({"2", "[Age]", "3 Rows, 2 Columns"}, Status(grd))

            ' A right-click opens the current cell for editing; its text goes nowhere else.
            vw.BeginEdit(True)
            ClickItem(grd.biRowDelete)
            Assert.Equal({"Ann", "Cleo"}, {1, 2}.Select(Function(r) grd.grdData.GetDataDisplay(r, 1)))
            Assert.Equal({"31", "27"}, {1, 2}.Select(Function(r) grd.grdData.GetDataDisplay(r, 2)))
            Assert.Equal("2 Rows, 2 Columns", grd.lblCounts.Text)

            vw.BeginEdit(True)
            ClickItem(grd.biColDelete)
            Assert.Equal(2, grd.grdData.Cols.Count)
            Assert.Equal("Name", grd.grdData.Cols(1).Name)
            Assert.Equal({"2", "[Name]", "2 Rows, 1 Columns"}, Status(grd))

            vw.CurrentCell = vw(0, 0)
            Press(grd, Keys.Delete)
            Assert.Equal("Cleo", grd.grdData.GetDataDisplay(1, 1))
            Assert.Equal("1 Rows, 1 Columns", grd.lblCounts.Text)
        End Using
    End Sub

End Class
