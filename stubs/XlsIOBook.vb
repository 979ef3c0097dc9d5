' Stand-in for Syncfusion.XlsIO (continued): the classes behind IApplication, IWorkbook, IWorksheet
' and IRange, each a thin layer over an NPOI workbook, sheet or block of cells.

Imports System.Globalization
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.XSSF.UserModel
Imports NP = NPOI.SS.UserModel

Namespace Syncfusion.XlsIO

    Friend Class XlsApplication
        Implements IApplication

        Private pWorkbooks As New WorkbookCollection

        ''' <summary>Held only.</summary>
        Public Property UseFastRecordParsing As Boolean = False Implements IApplication.UseFastRecordParsing
        Public Property CompressionLevel As Syncfusion.Compression.CompressionLevel = Syncfusion.Compression.CompressionLevel.Normal Implements IApplication.CompressionLevel

        Public ReadOnly Property Workbooks As WorkbookCollection Implements IApplication.Workbooks
            Get
                Return pWorkbooks
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A created workbook makes its NPOI workbook, in the format Version gives, when its sheets are
    ''' first used; the program sets Version before that. Styles are shared: one NPOI style per
    ''' distinct XlsStyleKey, so large sheets stay within the .xls style limit.
    ''' </summary>
    Friend Class XlsWorkbook
        Implements IWorkbook

        Private pOwner As WorkbookCollection
        Private pNames As String()
        Private pBook As NP.IWorkbook = Nothing
        Private pVersion As ExcelVersion = ExcelVersion.Excel2010
        Private pSheets As List(Of XlsWorksheet) = Nothing
        Private pStyles As New Dictionary(Of String, NP.ICellStyle)
        Private pKeys As New Dictionary(Of Short, XlsStyleKey)
        Private pFonts As New Dictionary(Of String, NP.IFont)

        Friend Sub New(ByVal Owner As WorkbookCollection, ByVal Names As String())
            pOwner = Owner
            pNames = Names
        End Sub

        Friend Sub New(ByVal Owner As WorkbookCollection, ByVal Book As NP.IWorkbook)
            pOwner = Owner
            pBook = Book
            pVersion = If(TypeOf Book Is HSSFWorkbook, ExcelVersion.Excel97to2003, ExcelVersion.Excel2010)
        End Sub

        Friend ReadOnly Property Book As NP.IWorkbook
            Get
                If pBook Is Nothing Then
                    If pVersion = ExcelVersion.Excel97to2003 Then
                        pBook = New HSSFWorkbook
                    Else
                        pBook = New XSSFWorkbook
                    End If
                    For Each Name As String In pNames
                        pBook.CreateSheet(Name)
                    Next
                End If
                Return pBook
            End Get
        End Property

        Friend ReadOnly Property Sheets As List(Of XlsWorksheet)
            Get
                If pSheets Is Nothing Then
                    pSheets = New List(Of XlsWorksheet)
                    For Ix As Integer = 0 To Book.NumberOfSheets - 1
                        pSheets.Add(New XlsWorksheet(Me, Book.GetSheetAt(Ix)))
                    Next
                End If
                Return pSheets
            End Get
        End Property

        Public Property Version As ExcelVersion Implements IWorkbook.Version
            Get
                Return pVersion
            End Get
            Set(value As ExcelVersion)
                ' Syncfusion lets Version be changed on any workbook, including one just opened,
                ' and writes the chosen format when the workbook is saved; here a different value
                ' throws NotSupportedException once the NPOI workbook exists. That happens at once
                ' for an opened file, and for a created workbook after the first use of Book,
                ' through Sheets, a style or SaveAs.
                If pBook IsNot Nothing AndAlso value <> pVersion Then
                    Throw New NotSupportedException("The workbook's format is fixed once its sheets have been used.")
                End If
                pVersion = value
            End Set
        End Property

        Public ReadOnly Property Worksheets As WorksheetCollection Implements IWorkbook.Worksheets
            Get
                Return New WorksheetCollection(Me)
            End Get
        End Property

        Public Sub SaveAs(ByVal file As String) Implements IWorkbook.SaveAs
            Using fs As New FileStream(file, FileMode.Create, FileAccess.Write)
                Book.Write(fs)
            End Using
        End Sub

        ''' <summary>SaveAsXLS saves the workbook (not a template), in the format Version gives.</summary>
        Public Sub SaveAs(ByVal file As String, ByVal saveType As ExcelSaveType) Implements IWorkbook.SaveAs
            SaveAs(file)
        End Sub

        Public Sub Close() Implements IWorkbook.Close
            If pBook IsNot Nothing Then pBook.Close()
            pOwner.Closed(Me)
        End Sub

        ''' <summary>The program closes without saving changes only.</summary>
        Public Sub Close(ByVal saveChanges As Boolean) Implements IWorkbook.Close
            Close()
        End Sub

#Region " Styles "

        Friend Function KeyOf(ByVal Style As NP.ICellStyle) As XlsStyleKey
            Dim k As XlsStyleKey = Nothing
            If pKeys.TryGetValue(Style.Index, k) Then Return k
            Return New XlsStyleKey
        End Function

        Friend Function StyleFor(ByVal k As XlsStyleKey) As NP.ICellStyle
            Dim s As NP.ICellStyle = Nothing
            If pStyles.TryGetValue(k.ToString, s) Then Return s

            s = Book.CreateCellStyle()
            Select Case k.HAlign
                Case ExcelHAlign.HAlignLeft : s.Alignment = NP.HorizontalAlignment.Left
                Case ExcelHAlign.HAlignCenter : s.Alignment = NP.HorizontalAlignment.Center
                Case ExcelHAlign.HAlignRight : s.Alignment = NP.HorizontalAlignment.Right
                Case Else : s.Alignment = NP.HorizontalAlignment.General
            End Select
            s.Indention = CShort(k.Indent)
            s.WrapText = k.Wrap
            If k.NumberFormat <> "" Then s.DataFormat = Book.CreateDataFormat().GetFormat(k.NumberFormat)
            s.SetFont(FontFor(k.FontColor, k.Bold))
            Dim xs As XSSFCellStyle = TryCast(s, XSSFCellStyle)
            If Not k.Fill.IsEmpty Then
                s.FillPattern = NP.FillPattern.SolidForeground
                If xs IsNot Nothing Then xs.SetFillForegroundColor(XColor(k.Fill)) Else s.FillForegroundColor = HColor(k.Fill)
            End If
            If Not k.Borders(0).IsEmpty Then
                s.BorderTop = NP.BorderStyle.Thin
                If xs IsNot Nothing Then xs.SetTopBorderColor(XColor(k.Borders(0))) Else s.TopBorderColor = HColor(k.Borders(0))
            End If
            If Not k.Borders(1).IsEmpty Then
                s.BorderBottom = NP.BorderStyle.Thin
                If xs IsNot Nothing Then xs.SetBottomBorderColor(XColor(k.Borders(1))) Else s.BottomBorderColor = HColor(k.Borders(1))
            End If
            If Not k.Borders(2).IsEmpty Then
                s.BorderLeft = NP.BorderStyle.Thin
                If xs IsNot Nothing Then xs.SetLeftBorderColor(XColor(k.Borders(2))) Else s.LeftBorderColor = HColor(k.Borders(2))
            End If
            If Not k.Borders(3).IsEmpty Then
                s.BorderRight = NP.BorderStyle.Thin
                If xs IsNot Nothing Then xs.SetRightBorderColor(XColor(k.Borders(3))) Else s.RightBorderColor = HColor(k.Borders(3))
            End If

            pStyles(k.ToString) = s
            pKeys(s.Index) = k
            Return s
        End Function

        Private Function FontFor(ByVal Color As Color, ByVal Bold As Boolean) As NP.IFont
            Dim Key As String = XlsStyleKey.ColorText(Color) & "|" & Bold.ToString
            Dim f As NP.IFont = Nothing
            If pFonts.TryGetValue(Key, f) Then Return f

            f = Book.CreateFont()
            f.IsBold = Bold
            If Not Color.IsEmpty Then
                If TypeOf f Is XSSFFont Then CType(f, XSSFFont).SetColor(XColor(Color)) Else f.Color = HColor(Color)
            End If
            pFonts(Key) = f
            Return f
        End Function

        Private Function XColor(ByVal c As Color) As XSSFColor
            Return New XSSFColor(New Byte() {c.R, c.G, c.B})
        End Function

        ''' <summary>.xls has a fixed palette: the nearest colour in it.</summary>
        Private Function HColor(ByVal c As Color) As Short
            Return CType(Book, HSSFWorkbook).GetCustomPalette().FindSimilarColor(c.R, c.G, c.B).Indexed
        End Function

#End Region

    End Class

    Friend Class XlsWorksheet
        Implements IWorksheet

        Friend Book As XlsWorkbook
        Friend Sheet As NP.ISheet
        Private pMigrant As MigrantRange

        Friend Sub New(ByVal Book As XlsWorkbook, ByVal Sheet As NP.ISheet)
            Me.Book = Book
            Me.Sheet = Sheet
            pMigrant = New MigrantRange(Me)
        End Sub

        Public ReadOnly Property Name As String Implements IWorksheet.Name
            Get
                Return Sheet.SheetName
            End Get
        End Property

        Public Property IsStringsPreserved As Boolean = False Implements IWorksheet.IsStringsPreserved

        Public ReadOnly Property UsedRange As IRange Implements IWorksheet.UsedRange
            Get
                Dim r1 As Integer = Integer.MaxValue, r2 As Integer = -1
                Dim c1 As Integer = Integer.MaxValue, c2 As Integer = -1
                For Ix As Integer = Sheet.FirstRowNum To Sheet.LastRowNum
                    Dim Row As NP.IRow = Sheet.GetRow(Ix)
                    If Row Is Nothing OrElse Row.LastCellNum <= 0 Then Continue For
                    r1 = Math.Min(r1, Ix)
                    r2 = Math.Max(r2, Ix)
                    c1 = Math.Min(c1, CInt(Row.FirstCellNum))
                    c2 = Math.Max(c2, Row.LastCellNum - 1)
                Next
                ' An empty sheet gives an empty block at A1.
                If r2 < 0 Then Return New XlsRange(Me, 1, 1, 0, 0)
                Return New XlsRange(Me, r1 + 1, c1 + 1, r2 + 1, c2 + 1)
            End Get
        End Property

        Public Function ExportDataTable(ByVal range As IRange, ByVal options As ExcelExportDataTableOptions) As DataTable Implements IWorksheet.ExportDataTable
            Dim Block As XlsRange = CType(range, XlsRange)
            Dim Fmt As New NP.DataFormatter(CultureInfo.CurrentCulture)
            Dim Eval As NP.IFormulaEvaluator = Nothing
            If (options And ExcelExportDataTableOptions.ComputedFormulaValues) <> 0 Then
                Eval = Book.Book.GetCreationHelper().CreateFormulaEvaluator()
            End If

            Dim Tbl As New DataTable(Name)
            Dim FirstRow As Integer = Block.Row
            For c As Integer = Block.Column To Block.LastColumn
                ' An empty name makes the DataTable give the default name ColumnN.
                Dim ColName As String = ""
                If (options And ExcelExportDataTableOptions.ColumnNames) <> 0 Then
                    Dim Cell As NP.ICell = CellAt(FirstRow, c, False)
                    If Cell IsNot Nothing Then ColName = Fmt.FormatCellValue(Cell, Eval)
                End If
                Tbl.Columns.Add(ColName, GetType(String))
            Next
            If (options And ExcelExportDataTableOptions.ColumnNames) <> 0 Then FirstRow += 1

            For r As Integer = FirstRow To Block.LastRow
                Dim Values(Block.LastColumn - Block.Column) As Object
                For c As Integer = Block.Column To Block.LastColumn
                    Dim Cell As NP.ICell = CellAt(r, c, False)
                    If Cell Is Nothing OrElse Cell.CellType = NP.CellType.Blank Then
                        Values(c - Block.Column) = DBNull.Value
                    Else
                        Values(c - Block.Column) = Fmt.FormatCellValue(Cell, Eval)
                    End If
                Next
                Tbl.Rows.Add(Values)
            Next
            Return Tbl
        End Function

        ''' <summary>Pixels at 96 dpi; 0 hides the row.</summary>
        Public Sub SetRowHeightInPixels(ByVal row As Integer, ByVal height As Double) Implements IWorksheet.SetRowHeightInPixels
            RowAt(row, True).HeightInPoints = CSng(height * 72 / 96)
            RowAt(row, True).ZeroHeight = (height = 0)
        End Sub

        ''' <summary>Only its indexer is used, so its own block is empty and reaching a cell scans nothing.</summary>
        Public ReadOnly Property Range As IRange Implements IWorksheet.Range
            Get
                Return New XlsRange(Me, 1, 1, 0, 0)
            End Get
        End Property

        Public ReadOnly Property MigrantRange As MigrantRange Implements IWorksheet.MigrantRange
            Get
                Return pMigrant
            End Get
        End Property

        Public ReadOnly Property Columns As IRange() Implements IWorksheet.Columns
            Get
                Dim Used As XlsRange = CType(UsedRange, XlsRange)
                Dim Result As New List(Of IRange)
                For c As Integer = Used.Column To Used.LastColumn
                    Result.Add(New XlsRange(Me, Used.Row, c, Used.LastRow, c))
                Next
                Return Result.ToArray
            End Get
        End Property

        Public Sub AutofitColumn(ByVal column As Integer) Implements IWorksheet.AutofitColumn
            Sheet.AutoSizeColumn(column - 1)
        End Sub

        ''' <summary>Pixels at 96 dpi, taking a character as 7 pixels (Excel's default font); 0 hides the column.</summary>
        Public Sub SetColumnWidthInPixels(ByVal column As Integer, ByVal width As Integer) Implements IWorksheet.SetColumnWidthInPixels
            Sheet.SetColumnWidth(column - 1, Math.Min(width * 256 \ 7, 255 * 256))
            Sheet.SetColumnHidden(column - 1, width = 0)
        End Sub

        ''' <summary>The row (1-based), made when Create is set and it does not exist yet.</summary>
        Friend Function RowAt(ByVal row As Integer, ByVal Create As Boolean) As NP.IRow
            Dim r As NP.IRow = Sheet.GetRow(row - 1)
            If r Is Nothing AndAlso Create Then r = Sheet.CreateRow(row - 1)
            Return r
        End Function

        Friend Function CellAt(ByVal row As Integer, ByVal column As Integer, ByVal Create As Boolean) As NP.ICell
            Dim r As NP.IRow = RowAt(row, Create)
            If r Is Nothing Then Return Nothing
            Dim c As NP.ICell = r.GetCell(column - 1)
            If c Is Nothing AndAlso Create Then c = r.CreateCell(column - 1)
            Return c
        End Function
    End Class

    Friend Class XlsRange
        Implements IRange

        Private pSheet As XlsWorksheet
        Friend Row As Integer
        Friend Column As Integer
        Friend LastRow As Integer
        Friend LastColumn As Integer

        Friend Sub New(ByVal Sheet As XlsWorksheet, ByVal Row As Integer, ByVal Column As Integer, ByVal LastRow As Integer, ByVal LastColumn As Integer)
            pSheet = Sheet
            Me.Row = Row
            Me.Column = Column
            Me.LastRow = LastRow
            Me.LastColumn = LastColumn
        End Sub

        ''' <summary>The cell at sheet row and column (1-based), wherever this block is.</summary>
        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal column As Integer) As IRange Implements IRange.Item
            Get
                Return New XlsRange(pSheet, row, column, row, column)
            End Get
        End Property

        ''' <summary>Every cell of the block, made where missing.</summary>
        Private Iterator Function Cells() As IEnumerable(Of NP.ICell)
            For r As Integer = Row To LastRow
                For c As Integer = Column To LastColumn
                    Yield pSheet.CellAt(r, c, True)
                Next
            Next
        End Function

        ''' <summary>Changes the style settings of each cell; Change gets the key, row and column.</summary>
        Friend Sub Restyle(ByVal Change As Action(Of XlsStyleKey, Integer, Integer))
            For r As Integer = Row To LastRow
                For c As Integer = Column To LastColumn
                    Dim Cell As NP.ICell = pSheet.CellAt(r, c, True)
                    Dim k As XlsStyleKey = pSheet.Book.KeyOf(Cell.CellStyle).Clone
                    Change(k, r, c)
                    Cell.CellStyle = pSheet.Book.StyleFor(k)
                Next
            Next
        End Sub

        ''' <summary>The text goes in as text.</summary>
        Public WriteOnly Property Text As String Implements IRange.Text
            Set(value As String)
                For Each Cell As NP.ICell In Cells()
                    Cell.SetCellValue(value)
                Next
            End Set
        End Property

        Public WriteOnly Property DateTime As Date Implements IRange.DateTime
            Set(value As Date)
                For Each Cell As NP.ICell In Cells()
                    Cell.SetCellValue(value)
                Next
                Dim Format As String = If(value.TimeOfDay = TimeSpan.Zero, "m/d/yyyy", "m/d/yyyy h:mm")
                Restyle(Sub(k, r, c) k.NumberFormat = Format)
            End Set
        End Property

        Public WriteOnly Property IndentLevel As Integer Implements IRange.IndentLevel
            Set(value As Integer)
                Restyle(Sub(k, r, c) k.Indent = value)
            End Set
        End Property

        Public WriteOnly Property WrapText As Boolean Implements IRange.WrapText
            Set(value As Boolean)
                Restyle(Sub(k, r, c) k.Wrap = value)
            End Set
        End Property

        Public WriteOnly Property HorizontalAlignment As ExcelHAlign Implements IRange.HorizontalAlignment
            Set(value As ExcelHAlign)
                Restyle(Sub(k, r, c) k.HAlign = value)
            End Set
        End Property

        Public ReadOnly Property CellStyle As RangeStyle Implements IRange.CellStyle
            Get
                Return New RangeStyle(Me)
            End Get
        End Property

        Public Sub BorderAround(ByVal lineStyle As ExcelLineStyle, ByVal LineColor As Color) Implements IRange.BorderAround
            If lineStyle = ExcelLineStyle.None Then LineColor = Color.Empty
            Restyle(Sub(k, r, c)
                        If r = Row Then k.Borders(0) = LineColor
                        If r = LastRow Then k.Borders(1) = LineColor
                        If c = Column Then k.Borders(2) = LineColor
                        If c = LastColumn Then k.Borders(3) = LineColor
                    End Sub)
        End Sub
    End Class

    ''' <summary>The settings one NPOI cell style is made from; equal keys share a style.</summary>
    Friend Class XlsStyleKey
        Friend HAlign As ExcelHAlign = ExcelHAlign.HAlignGeneral
        Friend Indent As Integer = 0
        Friend Wrap As Boolean = False
        Friend NumberFormat As String = ""
        Friend FontColor As Color = Color.Empty
        Friend Bold As Boolean = False
        Friend Fill As Color = Color.Empty
        ''' <summary>Thin border colours: top, bottom, left, right; Empty for none.</summary>
        Friend Borders As Color() = {Color.Empty, Color.Empty, Color.Empty, Color.Empty}

        Friend Function Clone() As XlsStyleKey
            Dim k As XlsStyleKey = CType(MemberwiseClone(), XlsStyleKey)
            k.Borders = CType(Borders.Clone, Color())
            Return k
        End Function

        Friend Shared Function ColorText(ByVal c As Color) As String
            If c.IsEmpty Then Return "-"
            Return c.ToArgb.ToString
        End Function

        Public Overrides Function ToString() As String
            Return String.Join("|", HAlign, Indent, Wrap, NumberFormat, ColorText(FontColor), Bold, ColorText(Fill),
                               ColorText(Borders(0)), ColorText(Borders(1)), ColorText(Borders(2)), ColorText(Borders(3)))
        End Function
    End Class

End Namespace
