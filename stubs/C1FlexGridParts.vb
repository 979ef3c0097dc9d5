' Stand-in for the parts of C1.Win.C1FlexGrid that go with the grid control (C1FlexGrid.vb): rows,
' columns, cell ranges, styles, event arguments and enums, as far as SolsaDex uses them.

Namespace C1.Win.C1FlexGrid

    Public Delegate Sub RowColEventHandler(ByVal sender As Object, ByVal e As RowColEventArgs)

    Public Class RowColEventArgs
        Inherits EventArgs

        Public Sub New(ByVal row As Integer, ByVal col As Integer)
            Me.Row = row
            Me.Col = col
        End Sub

        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Col As Integer
    End Class

    ''' <summary>One grid row: its cells (Data and UserData per column) and its own settings.</summary>
    Public Class Row
        Friend Cells As New List(Of Object)
        Friend CellUserData As New List(Of Object)

        ''' <summary>Held only; the view shows every row.</summary>
        Public Property Visible As Boolean = True
        ''' <summary>-1 means the default height. Held only.</summary>
        Public Property Height As Integer = -1
        Public Property UserData As Object = Nothing

        ''' <summary>This grid has no outline tree, so a row is never a node.</summary>
        Public ReadOnly Property Node As Node
            Get
                Return Nothing
            End Get
        End Property

        Friend Sub New(ByVal ColCount As Integer)
            For c As Integer = 1 To ColCount
                Cells.Add(Nothing)
                CellUserData.Add(Nothing)
            Next
        End Sub
    End Class

    ''' <summary>Row 0 is the caption row. Setting Count adds or drops rows at the end and keeps the rest.</summary>
    Public Class RowCollection
        Private pGrid As C1FlexGrid
        Private pList As New List(Of Row)
        Private pDefaultSize As Integer = 19

        Friend Sub New(ByVal Grid As C1FlexGrid)
            pGrid = Grid
        End Sub

        Public Property Count As Integer
            Get
                Return pList.Count
            End Get
            Set(value As Integer)
                If value < pList.Count Then pList.RemoveRange(value, pList.Count - value)
                While pList.Count < value
                    pList.Add(New Row(pGrid.Cols.Count))
                End While
                pGrid.LayoutChanged()
            End Set
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Row
            Get
                Return pList(index)
            End Get
        End Property

        Public Sub Remove(ByVal index As Integer)
            pGrid.CommitEdit()
            pList.RemoveAt(index)
            pGrid.LayoutChanged()
        End Sub

        ''' <summary>Default row height in pixels.</summary>
        Public Property DefaultSize As Integer
            Get
                Return pDefaultSize
            End Get
            Set(value As Integer)
                pDefaultSize = value
                pGrid.SetDefaultRowHeight(value)
            End Set
        End Property

        Friend ReadOnly Property All As List(Of Row)
            Get
                Return pList
            End Get
        End Property
    End Class

    Public Class Column
        Private pGrid As C1FlexGrid
        Private pCaption As String = ""
        Private pDataType As Type = Nothing
        Private pVisible As Boolean = True
        Private pTextAlign As TextAlignEnum = TextAlignEnum.GeneralCenter
        Friend pWidth As Integer = -1

        Friend Sub New(ByVal Grid As C1FlexGrid)
            pGrid = Grid
        End Sub

        ''' <summary>Shown in row 0.</summary>
        Public Property Caption As String
            Get
                Return pCaption
            End Get
            Set(value As String)
                pCaption = value
                pGrid.LayoutChanged()
            End Set
        End Property

        ''' <summary>The key for Cols.Contains and Cols.IndexOf.</summary>
        Public Property Name As String = ""

        ''' <summary>Values set are converted to this type; Boolean columns show checkboxes.</summary>
        Public Property DataType As Type
            Get
                Return pDataType
            End Get
            Set(value As Type)
                pDataType = value
                pGrid.LayoutChanged()
            End Set
        End Property

        ''' <summary>In pixels; negative means the default width.</summary>
        Public Property Width As Integer
            Get
                Return pWidth
            End Get
            Set(value As Integer)
                pWidth = value
                pGrid.LayoutChanged()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return pVisible
            End Get
            Set(value As Boolean)
                pVisible = value
                pGrid.LayoutChanged()
            End Set
        End Property

        Public Property TextAlign As TextAlignEnum
            Get
                Return pTextAlign
            End Get
            Set(value As TextAlignEnum)
                pTextAlign = value
                pGrid.LayoutChanged()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Column 0 is the fixed column. Setting Count adds or drops columns at the end and keeps the
    ''' cells of the rest.
    ''' </summary>
    Public Class ColumnCollection
        Private pGrid As C1FlexGrid
        Private pList As New List(Of Column)
        Private pFixed As Integer = 1

        Friend Sub New(ByVal Grid As C1FlexGrid)
            pGrid = Grid
        End Sub

        Public Property Count As Integer
            Get
                Return pList.Count
            End Get
            Set(value As Integer)
                If value < pList.Count Then
                    For Each r As Row In pGrid.Rows.All
                        r.Cells.RemoveRange(value, pList.Count - value)
                        r.CellUserData.RemoveRange(value, pList.Count - value)
                    Next
                    pList.RemoveRange(value, pList.Count - value)
                End If
                While pList.Count < value
                    pList.Add(New Column(pGrid))
                    For Each r As Row In pGrid.Rows.All
                        r.Cells.Add(Nothing)
                        r.CellUserData.Add(Nothing)
                    Next
                End While
                pGrid.LayoutChanged()
            End Set
        End Property

        ''' <summary>The number of fixed (header) columns at the left.</summary>
        Friend Property Fixed As Integer
            Get
                Return pFixed
            End Get
            Set(value As Integer)
                pFixed = value
                pGrid.LayoutChanged()
            End Set
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Column
            Get
                Return pList(index)
            End Get
        End Property

        ''' <summary>Appends a column and returns it.</summary>
        Public Function Add() As Column
            Count += 1
            Return pList(pList.Count - 1)
        End Function

        Public Sub Remove(ByVal index As Integer)
            pGrid.CommitEdit()
            For Each r As Row In pGrid.Rows.All
                r.Cells.RemoveAt(index)
                r.CellUserData.RemoveAt(index)
            Next
            pList.RemoveAt(index)
            pGrid.LayoutChanged()
        End Sub

        ''' <summary>The index of the first column with this Name (any case), or -1.</summary>
        Public Function IndexOf(ByVal name As String) As Integer
            If name = "" Then Return -1
            Return pList.FindIndex(Function(c) String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function Contains(ByVal name As String) As Boolean
            Return IndexOf(name) >= 0
        End Function
    End Class

    ''' <summary>A block of rows, as the grid's Selection gives it.</summary>
    Public Class CellRange
        Friend Sub New(ByVal TopRow As Integer, ByVal BottomRow As Integer)
            Me.TopRow = TopRow
            Me.BottomRow = BottomRow
        End Sub

        Public ReadOnly Property TopRow As Integer
        Public ReadOnly Property BottomRow As Integer
    End Class

    ''' <summary>How a kind of cell is drawn; read by the Excel export.</summary>
    Public Class CellStyle
        Public Property BackColor As Color
        Public Property ForeColor As Color
        Public Property Font As Font
        Public Property WordWrap As Boolean = False
        Public ReadOnly Property Border As New CellBorder
    End Class

    Public Class CellBorder
        Public Property Color As Color = SystemColors.ControlDark
    End Class

    Public Class CellStyleCollection
        Private pNormal As CellStyle
        Private pFixed As CellStyle

        Friend Sub New(ByVal GridFont As Font)
            pNormal = New CellStyle With {.BackColor = SystemColors.Window, .ForeColor = SystemColors.WindowText, .Font = GridFont}
            pFixed = New CellStyle With {.BackColor = SystemColors.Control, .ForeColor = SystemColors.ControlText, .Font = GridFont}
        End Sub

        Default Public ReadOnly Property Item(ByVal Style As CellStyleEnum) As CellStyle
            Get
                If Style = CellStyleEnum.Fixed Then Return pFixed
                Return pNormal
            End Get
        End Property
    End Class

    ''' <summary>The outline tree's settings; Column is -1 because this grid has no tree.</summary>
    Public Class GridTree
        Public Property Column As Integer = -1
    End Class

    Public Class Node
        Public Property Level As Integer = 0
    End Class

    Public Enum CheckEnum
        None
        Checked
        Unchecked
        TSChecked
        TSUnchecked
    End Enum

    Public Enum CellStyleEnum
        Normal
        Fixed
    End Enum

    Public Enum TextAlignEnum
        LeftCenter
        CenterCenter
        RightCenter
        GeneralCenter
    End Enum

    Public Enum AllowDraggingEnum
        None
        Columns
        Rows
        Both
    End Enum

    Public Enum ClipboardCopyModeEnum
        None
        DataOnly
    End Enum

    Public Enum VisualStyle
        Custom
        Office2010Blue
    End Enum

End Namespace

Namespace C1.Win.C1FlexGrid.Util.BaseControls

    Public Enum BorderStyleEnum
        None
        FixedSingle
        Fixed3D
    End Enum

End Namespace
