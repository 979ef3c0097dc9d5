' Stand-in for the C1.Win.C1FlexGrid grid control (C1FlexGrid), written from what SolsaDex calls.
' The cells live in the Rows/Cols model of C1FlexGridParts.vb; a DataGridView in virtual mode shows
' them and does the in-place editing. Row 0 is the caption row (the view's column headers) and the
' fixed columns (column 0) are the view's row headers, so view cell (c, r) is grid cell (r + 1, c + Fixed).

Imports System.ComponentModel
Imports System.Text
Imports System.Text.RegularExpressions

Namespace C1.Win.C1FlexGrid

    Public Class C1FlexGrid
        Inherits Control
        Implements ISupportInitialize

        Private WithEvents pView As DataGridView = New GridView
        Private pRows As RowCollection
        Private pCols As ColumnCollection
        Private pStyles As CellStyleCollection
        Private pTree As New GridTree
        Private pUpdating As Integer = 0
        Private pRow As Integer = -1
        Private pCol As Integer = -1
        ' True while the grid itself moves the view's cursor or rebuilds its columns.
        Private pMoving As Boolean = False
        Private pAutoClipboard As Boolean = False
        Private pBorderStyle As Util.BaseControls.BorderStyleEnum = Util.BaseControls.BorderStyleEnum.Fixed3D

        Public Event AfterEdit As RowColEventHandler
        Public Event AfterDeleteRow As RowColEventHandler
        Public Event RowColChange As EventHandler

        Public Sub New()
            pRows = New RowCollection(Me)
            pCols = New ColumnCollection(Me)
            pStyles = New CellStyleCollection(Me.Font)
            With pView
                .Dock = DockStyle.Fill
                .VirtualMode = True
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .RowHeadersWidth = 22
                .ClipboardCopyMode = DataGridViewClipboardCopyMode.Disable
            End With
            Me.Controls.Add(pView)
            pCols.Count = 1
            pRows.Count = 1
        End Sub

#Region " Layout "

        Public ReadOnly Property Rows As RowCollection
            Get
                Return pRows
            End Get
        End Property

        Public ReadOnly Property Cols As ColumnCollection
            Get
                Return pCols
            End Get
        End Property

        ''' <summary>
        ''' "count,fixed,...,Columns:" followed by Tab-separated "index{Key:Value;...}" entries.
        ''' Width, Caption (quoted), Name, DataType (a type name), TextAlign and Visible are read.
        ''' </summary>
        Public Property ColumnInfo As String
            Get
                Dim sb As New StringBuilder(String.Format("{0},{1},0,0,0,95,Columns:", pCols.Count, pCols.Fixed))
                For c As Integer = 0 To pCols.Count - 1
                    With pCols(c)
                        sb.AppendFormat("{0}{{Width:{1};Caption:""{2}"";Name:""{3}"";", c, .Width, .Caption, .Name)
                        If .DataType IsNot Nothing Then sb.AppendFormat("DataType:{0};", .DataType.FullName)
                        sb.AppendFormat("TextAlign:{0};Visible:{1};}}" & vbTab, .TextAlign, .Visible)
                    End With
                Next
                Return sb.ToString
            End Get
            Set(value As String)
                BeginUpdate()
                Dim Parts As String() = value.Split(New String() {"Columns:"}, 2, StringSplitOptions.None)
                Dim Head As String() = Parts(0).Split(","c)
                pCols.Count = 0
                pCols.Count = CInt(Head(0))
                pCols.Fixed = CInt(Head(1))
                If Parts.Length > 1 Then
                    For Each Entry As Match In Regex.Matches(Parts(1), "(\d+)\{((?:""[^""]*""|[^}])*)\}")
                        Dim Col As Column = pCols(CInt(Entry.Groups(1).Value))
                        For Each Prop As Match In Regex.Matches(Entry.Groups(2).Value, "(\w+):(?:""([^""]*)""|([^;]*));")
                            Dim Val As String = Prop.Groups(2).Value & Prop.Groups(3).Value
                            Select Case Prop.Groups(1).Value
                                Case "Width" : Col.Width = CInt(Val)
                                Case "Caption" : Col.Caption = Val
                                Case "Name" : Col.Name = Val
                                Case "DataType" : Col.DataType = Type.GetType(Val)
                                Case "TextAlign" : Col.TextAlign = CType([Enum].Parse(GetType(TextAlignEnum), Val), TextAlignEnum)
                                Case "Visible" : Col.Visible = CBool(Val)
                            End Select
                        Next
                    Next
                End If
                EndUpdate()
            End Set
        End Property

        ''' <summary>Stops the view from following the model until EndUpdate.</summary>
        Public Sub BeginUpdate()
            pUpdating += 1
        End Sub

        Public Sub EndUpdate()
            If pUpdating > 0 Then pUpdating -= 1
            If pUpdating = 0 Then RefreshView()
        End Sub

        ''' <summary>Sizes every shown column to its content; the widths found become Cols(c).Width.</summary>
        Public Sub AutoSizeCols()
            RefreshView()
            pView.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
            For c As Integer = 0 To pView.Columns.Count - 1
                pCols(c + pCols.Fixed).pWidth = pView.Columns(c).Width
            Next
        End Sub

        ''' <summary>
        ''' Called by Rows and Cols before they remove one: an edit open in the view is stored while
        ''' its cell is still the one the view shows.
        ''' </summary>
        Friend Sub CommitEdit()
            If pView.IsCurrentCellInEditMode Then pView.EndEdit()
        End Sub

        ''' <summary>Called by Rows, Cols and Column whenever the layout changes.</summary>
        Friend Sub LayoutChanged()
            If pUpdating = 0 Then RefreshView()
        End Sub

        ''' <summary>Brings the view in line with the model: columns, captions, widths, row count, cursor.</summary>
        Private Sub RefreshView()
            Dim Fixed As Integer = pCols.Fixed
            Dim ViewCols As Integer = Math.Max(0, pCols.Count - Fixed)
            Dim Same As Boolean = (pView.Columns.Count = ViewCols)
            For c As Integer = 0 To ViewCols - 1
                If Not Same Then Exit For
                Same = (TypeOf pView.Columns(c) Is DataGridViewCheckBoxColumn) = (pCols(c + Fixed).DataType Is GetType(Boolean))
            Next

            pMoving = True
            If Not Same Then
                pView.RowCount = 0
                pView.Columns.Clear()
                For c As Integer = 0 To ViewCols - 1
                    Dim vc As DataGridViewColumn
                    If pCols(c + Fixed).DataType Is GetType(Boolean) Then
                        vc = New DataGridViewCheckBoxColumn
                        vc.DefaultCellStyle.DataSourceNullValue = False
                    Else
                        vc = New DataGridViewTextBoxColumn
                        vc.DefaultCellStyle.DataSourceNullValue = ""
                    End If
                    vc.SortMode = DataGridViewColumnSortMode.NotSortable
                    pView.Columns.Add(vc)
                Next
            End If
            For c As Integer = 0 To ViewCols - 1
                Dim Col As Column = pCols(c + Fixed)
                With pView.Columns(c)
                    .HeaderText = Col.Caption
                    .Visible = Col.Visible
                    If Col.Width > 0 Then .Width = Math.Max(Col.Width, .MinimumWidth)
                    .DefaultCellStyle.Alignment = ToViewAlign(Col.TextAlign)
                End With
            Next
            pView.RowHeadersVisible = (Fixed > 0)
            Dim ViewRows As Integer = If(ViewCols > 0, Math.Max(0, pRows.Count - 1), 0)
            If pView.RowCount <> ViewRows Then pView.RowCount = ViewRows

            ' The cursor stays on its cell, or the nearest one left, or else goes to the first cell.
            ' SyncCursor then compares with the old position and raises RowColChange if it moved.
            Dim KeepRow As Integer = Math.Min(pRow, pRows.Count - 1)
            Dim KeepCol As Integer = Math.Min(pCol, pCols.Count - 1)
            If InView(KeepRow, KeepCol) Then
                pView.CurrentCell = pView(KeepCol - Fixed, KeepRow - 1)
            ElseIf pView.CurrentCell Is Nothing AndAlso ViewRows > 0 AndAlso pView.Columns(0).Visible Then
                pView.CurrentCell = pView(0, 0)
            End If
            pMoving = False
            pView.Invalidate()
            SyncCursor()
        End Sub

        Private Function ToViewAlign(ByVal Align As TextAlignEnum) As DataGridViewContentAlignment
            Select Case Align
                Case TextAlignEnum.LeftCenter : Return DataGridViewContentAlignment.MiddleLeft
                Case TextAlignEnum.CenterCenter : Return DataGridViewContentAlignment.MiddleCenter
                Case TextAlignEnum.RightCenter : Return DataGridViewContentAlignment.MiddleRight
            End Select
            Return DataGridViewContentAlignment.NotSet
        End Function

        Private Function InView(ByVal r As Integer, ByVal c As Integer) As Boolean
            Return r >= 1 AndAlso r - 1 < pView.RowCount AndAlso c >= pCols.Fixed AndAlso c - pCols.Fixed < pView.Columns.Count _
                AndAlso pView.Columns(c - pCols.Fixed).Visible
        End Function

#End Region

#Region " Cells "

        ''' <summary>
        ''' Row 0 sets the column caption. Other values are converted to the column's DataType when it
        ''' has one; False (and nothing stored) when they cannot be.
        ''' </summary>
        Public Function SetData(ByVal r As Integer, ByVal c As Integer, ByVal value As Object) As Boolean
            If r = 0 Then
                pCols(c).Caption = Convert.ToString(value)
                Return True
            End If
            Dim T As Type = pCols(c).DataType
            If T IsNot Nothing AndAlso value IsNot Nothing AndAlso Not IsDBNull(value) AndAlso Not T.IsInstanceOfType(value) Then
                If T Is GetType(String) Then
                    value = Convert.ToString(value)
                Else
                    Try
                        value = Convert.ChangeType(value, T)
                    Catch ex As Exception
                        Return False
                    End Try
                End If
            End If
            pRows(r).Cells(c) = value
            If pUpdating = 0 AndAlso InView(r, c) Then pView.InvalidateCell(c - pCols.Fixed, r - 1)
            Return True
        End Function

        ''' <summary>Row 0 gives the column caption.</summary>
        Public Function GetData(ByVal r As Integer, ByVal c As Integer) As Object
            If r = 0 Then Return pCols(c).Caption
            Return pRows(r).Cells(c)
        End Function

        Public Function GetDataDisplay(ByVal r As Integer, ByVal c As Integer) As String
            Return Convert.ToString(GetData(r, c))
        End Function

        Public Function GetDataDisplay(ByVal r As Integer, ByVal colName As String) As String
            Return GetDataDisplay(r, pCols.IndexOf(colName))
        End Function

        Public Sub SetUserData(ByVal r As Integer, ByVal c As Integer, ByVal value As Object)
            pRows(r).CellUserData(c) = value
        End Sub

        Public Function GetUserData(ByVal r As Integer, ByVal c As Integer) As Object
            Return pRows(r).CellUserData(c)
        End Function

        ''' <summary>Checked or Unchecked for the scrollable cells of a Boolean column, None otherwise.</summary>
        Public Function GetCellCheck(ByVal r As Integer, ByVal c As Integer) As CheckEnum
            If r < 1 OrElse c < pCols.Fixed OrElse pCols(c).DataType IsNot GetType(Boolean) Then Return CheckEnum.None
            Dim v As Object = GetData(r, c)
            If TypeOf v Is Boolean AndAlso CBool(v) Then Return CheckEnum.Checked
            Return CheckEnum.Unchecked
        End Function

#End Region

#Region " Styles "

        Public ReadOnly Property Styles As CellStyleCollection
            Get
                Return pStyles
            End Get
        End Property

        ''' <summary>The style a cell is drawn with: Fixed for the caption row and fixed columns, else Normal.</summary>
        Public Function GetCellStyleDisplay(ByVal r As Integer, ByVal c As Integer) As CellStyle
            If r < 1 OrElse c < pCols.Fixed Then Return pStyles(CellStyleEnum.Fixed)
            Return pStyles(CellStyleEnum.Normal)
        End Function

        ''' <summary>A cell's own style; this grid never gives a cell one, so always Nothing.</summary>
        Public Function GetCellStyle(ByVal r As Integer, ByVal c As Integer) As CellStyle
            Return Nothing
        End Function

        Public ReadOnly Property Tree As GridTree
            Get
                Return pTree
            End Get
        End Property

#End Region

#Region " Cursor and selection "

        Public Property Row As Integer
            Get
                Return pRow
            End Get
            Set(value As Integer)
                MoveTo(value, pCol)
            End Set
        End Property

        Public Property Col As Integer
            Get
                Return pCol
            End Get
            Set(value As Integer)
                MoveTo(pRow, value)
            End Set
        End Property

        Private Sub MoveTo(ByVal r As Integer, ByVal c As Integer)
            Dim Changed As Boolean = (r <> pRow OrElse c <> pCol)
            pRow = r
            pCol = c
            If InView(r, c) Then
                pMoving = True
                pView.CurrentCell = pView(c - pCols.Fixed, r - 1)
                pMoving = False
            End If
            If Changed AndAlso r >= 0 AndAlso c >= 0 Then RaiseEvent RowColChange(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Takes the cursor from the view after the user (or the view itself) moved it. The view
        ''' drops its current cell for a moment when its window is made; that is not a move while the
        ''' cursor's cell is still shown.
        ''' </summary>
        Private Sub SyncCursor()
            If pMoving Then Exit Sub
            If pView.CurrentCell Is Nothing AndAlso InView(pRow, pCol) Then Exit Sub
            Dim r As Integer = -1
            Dim c As Integer = -1
            If pView.CurrentCell IsNot Nothing Then
                r = pView.CurrentCell.RowIndex + 1
                c = pView.CurrentCell.ColumnIndex + pCols.Fixed
            End If
            If r = pRow AndAlso c = pCol Then Exit Sub
            pRow = r
            pCol = c
            If r >= 0 AndAlso c >= 0 Then RaiseEvent RowColChange(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The rows spanned by the selected cells, or the cursor row when none are selected.</summary>
        Public ReadOnly Property Selection As CellRange
            Get
                Dim Top As Integer = Integer.MaxValue
                Dim Bottom As Integer = -1
                For Each Cell As DataGridViewCell In pView.SelectedCells
                    Top = Math.Min(Top, Cell.RowIndex + 1)
                    Bottom = Math.Max(Bottom, Cell.RowIndex + 1)
                Next
                If Bottom < 0 Then Return New CellRange(pRow, pRow)
                Return New CellRange(Top, Bottom)
            End Get
        End Property

        ''' <summary>Scrolls the cell into view.</summary>
        Public Sub ShowCell(ByVal r As Integer, ByVal c As Integer)
            If Not InView(r, c) Then Exit Sub
            If Not pView.Rows(r - 1).Displayed Then pView.FirstDisplayedScrollingRowIndex = r - 1
            If Not pView.Columns(c - pCols.Fixed).Displayed Then pView.FirstDisplayedScrollingColumnIndex = c - pCols.Fixed
        End Sub

#End Region

#Region " Options "

        ''' <summary>Del deletes the rows of the selection, raising AfterDeleteRow for each.</summary>
        Public Property AllowDelete As Boolean = False
        ''' <summary>Held only: rows and columns are not dragged.</summary>
        Public Property AllowDragging As AllowDraggingEnum = AllowDraggingEnum.None
        ''' <summary>Held only.</summary>
        Public Property ClipboardCopyMode As ClipboardCopyModeEnum = ClipboardCopyModeEnum.None
        ''' <summary>Held only.</summary>
        Public Property VisualStyle As VisualStyle = VisualStyle.Custom

        ''' <summary>Ctrl+C copies the selected cells (the view's own copy); there is no paste.</summary>
        Public Property AutoClipboard As Boolean
            Get
                Return pAutoClipboard
            End Get
            Set(value As Boolean)
                pAutoClipboard = value
                pView.ClipboardCopyMode = If(value, DataGridViewClipboardCopyMode.EnableWithoutHeaderText, DataGridViewClipboardCopyMode.Disable)
            End Set
        End Property

        Public Property BorderStyle As Util.BaseControls.BorderStyleEnum
            Get
                Return pBorderStyle
            End Get
            Set(value As Util.BaseControls.BorderStyleEnum)
                pBorderStyle = value
                Select Case value
                    Case Util.BaseControls.BorderStyleEnum.None : pView.BorderStyle = System.Windows.Forms.BorderStyle.None
                    Case Util.BaseControls.BorderStyleEnum.FixedSingle : pView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                    Case Else : pView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                End Select
            End Set
        End Property

        Friend Sub SetDefaultRowHeight(ByVal Height As Integer)
            pView.RowTemplate.Height = Height
        End Sub

#End Region

#Region " View events "

        Private Sub pView_CellValueNeeded(sender As Object, e As DataGridViewCellValueEventArgs) Handles pView.CellValueNeeded
            Dim c As Integer = e.ColumnIndex + pCols.Fixed
            If pCols(c).DataType Is GetType(Boolean) Then
                e.Value = GetData(e.RowIndex + 1, c)
            Else
                e.Value = GetDataDisplay(e.RowIndex + 1, c)
            End If
        End Sub

        ''' <summary>An edit the user committed: stored with SetData, then AfterEdit.</summary>
        Private Sub pView_CellValuePushed(sender As Object, e As DataGridViewCellValueEventArgs) Handles pView.CellValuePushed
            Dim r As Integer = e.RowIndex + 1
            Dim c As Integer = e.ColumnIndex + pCols.Fixed
            If SetData(r, c, e.Value) Then RaiseEvent AfterEdit(Me, New RowColEventArgs(r, c))
        End Sub

        ''' <summary>A checkbox click is committed at once, as a toggle rather than a pending edit.</summary>
        Private Sub pView_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles pView.CurrentCellDirtyStateChanged
            If pView.IsCurrentCellDirty AndAlso TypeOf pView.CurrentCell Is DataGridViewCheckBoxCell Then
                pView.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        End Sub

        Private Sub pView_CurrentCellChanged(sender As Object, e As EventArgs) Handles pView.CurrentCellChanged
            SyncCursor()
        End Sub

        ''' <summary>A width the user drags (or AutoSizeCols sets) becomes the column's Width.</summary>
        Private Sub pView_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles pView.ColumnWidthChanged
            If pMoving Then Exit Sub
            pCols(e.Column.Index + pCols.Fixed).pWidth = e.Column.Width
        End Sub

        ''' <summary>Keys pressed in the view are the grid's own KeyDown.</summary>
        Private Sub pView_KeyDown(sender As Object, e As KeyEventArgs) Handles pView.KeyDown
            OnKeyDown(e)
        End Sub

        ''' <summary>
        ''' The view. Ctrl+0 outside an edit goes to the grid's KeyDown alone, before the view sees it:
        ''' the view would take it as typing (start an edit) and blank the cell after a KeyDown handler
        ''' has set it. The character and key messages that follow it, up to the 0 key's release, are
        ''' dropped too, as the view would start an edit on them.
        ''' </summary>
        Private Class GridView
            Inherits DataGridView

            Private pTookCtrl0 As Boolean = False

            Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
                If IsCurrentCellInEditMode OrElse (keyData <> (Keys.Control Or Keys.D0) AndAlso keyData <> (Keys.Control Or Keys.NumPad0)) Then
                    Return MyBase.ProcessCmdKey(msg, keyData)
                End If
                pTookCtrl0 = True
                CType(Parent, C1FlexGrid).OnKeyDown(New KeyEventArgs(keyData))
                Return True
            End Function

            Protected Overrides Function ProcessKeyEventArgs(ByRef m As Message) As Boolean
                If Not pTookCtrl0 Then Return MyBase.ProcessKeyEventArgs(m)
                ' WM_KEYUP of the 0 key ends the key press.
                Dim Key As Keys = CType(m.WParam.ToInt32, Keys)
                If m.Msg = &H101 AndAlso (Key = Keys.D0 OrElse Key = Keys.NumPad0) Then pTookCtrl0 = False
                Return True
            End Function
        End Class

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled OrElse e.KeyCode <> Keys.Delete OrElse Not AllowDelete OrElse pRow < 1 Then Exit Sub
            e.Handled = True
            Dim Sel As CellRange = Selection
            For r As Integer = Sel.BottomRow To Sel.TopRow Step -1
                pRows.Remove(r)
                RaiseEvent AfterDeleteRow(Me, New RowColEventArgs(r, -1))
            Next
        End Sub

#End Region

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            EndUpdate()
        End Sub

    End Class

End Namespace
