' Stand-in for Syncfusion.XlsIO and Syncfusion.Compression: the engine, application, workbook,
' worksheet and range types SolsaDex uses to read and write Excel files. The work is handed on to
' NPOI (XlsIOBook.vb): HSSF for Excel 97-2003 (.xls) and XSSF for Excel 2010 (.xlsx).

Imports System.IO
Imports NP = NPOI.SS.UserModel

Namespace Syncfusion.Compression

    ''' <summary>Held only: NPOI picks its own compression.</summary>
    Public Enum CompressionLevel
        Normal
    End Enum

End Namespace

Namespace Syncfusion.XlsIO

    Public Enum ExcelVersion
        Excel97to2003
        Excel2010
    End Enum

    Public Enum ExcelSaveType
        SaveAsXLS
    End Enum

    <Flags>
    Public Enum ExcelExportDataTableOptions
        ColumnNames = 1
        ComputedFormulaValues = 2
    End Enum

    Public Enum ExcelHAlign
        HAlignGeneral
        HAlignLeft
        HAlignCenter
        HAlignRight
    End Enum

    Public Enum ExcelLineStyle
        None
        Thin
    End Enum

    Public Class ExcelEngine
        Implements IDisposable

        Private pExcel As New XlsApplication

        Public ReadOnly Property Excel As IApplication
            Get
                Return pExcel
            End Get
        End Property

        ''' <summary>Held only: Dispose never throws for unsaved workbooks.</summary>
        Public Property ThrowNotSavedOnDestroy As Boolean = False

        ''' <summary>Closes every workbook still open.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            pExcel.Workbooks.CloseAll()
        End Sub
    End Class

    Public Interface IApplication
        Property UseFastRecordParsing As Boolean
        Property CompressionLevel As Syncfusion.Compression.CompressionLevel
        ReadOnly Property Workbooks As WorkbookCollection
    End Interface

    Public Class WorkbookCollection
        Private pOpen As New List(Of XlsWorkbook)

        Friend Sub New()
        End Sub

        ''' <summary>A new workbook with one empty worksheet per name, in order.</summary>
        Public Function Create(ByVal names As String()) As IWorkbook
            Dim wb As New XlsWorkbook(Me, names)
            pOpen.Add(wb)
            Return wb
        End Function

        ''' <summary>The format is read from the file itself, so version is not needed.</summary>
        Public Function Open(ByVal file As String, ByVal version As ExcelVersion) As IWorkbook
            Dim wb As New XlsWorkbook(Me, NP.WorkbookFactory.Create(New MemoryStream(IO.File.ReadAllBytes(file))))
            pOpen.Add(wb)
            Return wb
        End Function

        Friend Sub Closed(ByVal wb As XlsWorkbook)
            pOpen.Remove(wb)
        End Sub

        Friend Sub CloseAll()
            For Each wb As XlsWorkbook In pOpen.ToArray
                wb.Close()
            Next
        End Sub
    End Class

    Public Interface IWorkbook
        ''' <summary>Chooses the file format: Excel97to2003 writes .xls, Excel2010 .xlsx.</summary>
        Property Version As ExcelVersion
        ReadOnly Property Worksheets As WorksheetCollection
        Sub SaveAs(ByVal file As String)
        Sub SaveAs(ByVal file As String, ByVal saveType As ExcelSaveType)
        Sub Close()
        Sub Close(ByVal saveChanges As Boolean)
    End Interface

    Public Class WorksheetCollection
        Private pBook As XlsWorkbook

        Friend Sub New(ByVal Book As XlsWorkbook)
            pBook = Book
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As IWorksheet
            Get
                Return pBook.Sheets(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return pBook.Sheets.Count
            End Get
        End Property
    End Class

    Public Interface IWorksheet
        ReadOnly Property Name As String
        ''' <summary>The block from the first to the last row and column holding cells.</summary>
        ReadOnly Property UsedRange As IRange
        ''' <summary>Held only: text is always written as text.</summary>
        Property IsStringsPreserved As Boolean
        ''' <summary>
        ''' One String column per range column and one row per range row; blank cells give DBNull.
        ''' With ColumnNames the first row gives the column names; with ComputedFormulaValues formula
        ''' cells give their results, otherwise their formulas. Values are the text Excel shows.
        ''' </summary>
        Function ExportDataTable(ByVal range As IRange, ByVal options As ExcelExportDataTableOptions) As DataTable
        Sub SetRowHeightInPixels(ByVal row As Integer, ByVal height As Double)
        ''' <summary>Cells are reached through its default indexer: Range(row, column), 1-based.</summary>
        ReadOnly Property Range As IRange
        ReadOnly Property MigrantRange As MigrantRange
        ''' <summary>The used range's columns, first to last.</summary>
        ReadOnly Property Columns As IRange()
        Sub AutofitColumn(ByVal column As Integer)
        Sub SetColumnWidthInPixels(ByVal column As Integer, ByVal width As Integer)
    End Interface

    ''' <summary>A block of cells; rows and columns are 1-based. Setting a value sets every cell in it.</summary>
    Public Interface IRange
        Default ReadOnly Property Item(ByVal row As Integer, ByVal column As Integer) As IRange
        WriteOnly Property Text As String
        ''' <summary>Sets the value and a date format.</summary>
        WriteOnly Property DateTime As Date
        WriteOnly Property IndentLevel As Integer
        WriteOnly Property WrapText As Boolean
        WriteOnly Property HorizontalAlignment As ExcelHAlign
        ReadOnly Property CellStyle As RangeStyle
        ''' <summary>Draws the outline of the block.</summary>
        Sub BorderAround(ByVal lineStyle As ExcelLineStyle, ByVal color As Color)
    End Interface

    ''' <summary>One reusable single-cell range, pointed at a cell with ResetRowColumn.</summary>
    Public Class MigrantRange
        Private pSheet As XlsWorksheet
        Private pCell As XlsRange

        Friend Sub New(ByVal Sheet As XlsWorksheet)
            pSheet = Sheet
            pCell = New XlsRange(Sheet, 1, 1, 1, 1)
        End Sub

        Public Sub ResetRowColumn(ByVal row As Integer, ByVal column As Integer)
            pCell = New XlsRange(pSheet, row, column, row, column)
        End Sub

        Public WriteOnly Property Text As String
            Set(value As String)
                pCell.Text = value
            End Set
        End Property
    End Class

    Public Class RangeStyle
        Private pRange As XlsRange

        Friend Sub New(ByVal Range As XlsRange)
            pRange = Range
        End Sub

        Public WriteOnly Property HorizontalAlignment As ExcelHAlign
            Set(value As ExcelHAlign)
                pRange.HorizontalAlignment = value
            End Set
        End Property

        ''' <summary>The fill colour (solid).</summary>
        Public WriteOnly Property Color As Color
            Set(value As Color)
                pRange.Restyle(Sub(k, r, c) k.Fill = value)
            End Set
        End Property

        Public ReadOnly Property Font As RangeFont
            Get
                Return New RangeFont(pRange)
            End Get
        End Property
    End Class

    Public Class RangeFont
        Private pRange As XlsRange

        Friend Sub New(ByVal Range As XlsRange)
            pRange = Range
        End Sub

        Public WriteOnly Property RGBColor As Color
            Set(value As Color)
                pRange.Restyle(Sub(k, r, c) k.FontColor = value)
            End Set
        End Property

        Public WriteOnly Property Bold As Boolean
            Set(value As Boolean)
                pRange.Restyle(Sub(k, r, c) k.Bold = value)
            End Set
        End Property
    End Class

End Namespace
