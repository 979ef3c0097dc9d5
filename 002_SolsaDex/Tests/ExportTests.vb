Imports System.IO
Imports NPOI.SS.UserModel
Imports SolsaDex
Imports Xunit

''' <summary>
''' Export a sheet: the ribbon's Export opens the "Export Worksheet To" dialog of the selected
''' sheet; its name boxes are filled as the browse buttons' OK fills them, then Save (OK) or Apply.
''' </summary>
Public Class ExportTests

    ''' <summary>The cells of the first worksheet (named Sheet1) as text, read back through NPOI.</summary>
    Private Shared Function ReadCells(ByVal Filename As String) As String(,)
        ' WorkbookFactory.Create reads both the zip and the OLE2 formats, so the same check serves
        ' the .xlsx and the .xls exports.
        Using wb As IWorkbook = WorkbookFactory.Create(Filename)
            Dim sht As ISheet = wb.GetSheetAt(0)
            Assert.Equal("Sheet1", sht.SheetName)
            ' VB array bounds are upper bounds, so (3, 1) holds 4 rows by 2 columns: the header
            ' row and the three people.
            Dim Cells(3, 1) As String
            For r As Integer = 0 To 3
                For c As Integer = 0 To 1
                    ' DataFormatter renders each cell as Excel would show it, so a numeric age
                    ' compares as the text "31".
                    Cells(r, c) = New DataFormatter().FormatCellValue(sht.GetRow(r).GetCell(c))
                Next
            Next
            Return Cells
        End Using
    End Function

    <Fact>
    Public Sub Excel_SaveWritesXlsxAndCloses_ApplyWritesOldXlsAndOffersToOpenIt()
        ' Xls differs from Xlsx only in its extension, so the version toggle later must produce
        ' exactly this name.
        Dim Xlsx As String = TempName("Export", ".xlsx")
        Dim Xls As String = Path.ChangeExtension(Xlsx, ".xls")
        Try
            Using frm As New DataManager
                LoadedGrid(frm)

                Dim dlg As ExportData = ClickOpening(Of ExportData)(frm.biExportSheet)
                ' The Excel tab is the one selected when the dialog opens.
                Assert.Same(dlg.tbiExcel, dlg.tabMain.SelectedTab)
                dlg.txtFilenameXls.Text = Xlsx
                ' OK writes the file and disposes the dialog; Save, used further down, writes it
                ' and leaves the dialog open.
                dlg.btnOk.PerformClick()
                Assert.True(dlg.IsDisposed)
                ' .xlsx is a zip package.
                Assert.Equal(New Byte() {&H50, &H4B}, File.ReadAllBytes(Xlsx).Take(2).ToArray)
                Assert.Equal(New String(,) {{"Name", "Age"}, {"Ann", "31"}, {"Bob", "42"}, {"Cleo", "27"}}, ReadCells(Xlsx))

                ' Each Export click opens a new dialog instance, since the first one was disposed.
                dlg = ClickOpening(Of ExportData)(frm.biExportSheet)
                ' The version buttons change only the name's own extension, in any case.
                dlg.txtFilenameXls.Text = "/data/a.xlsx.d/REPORT.XLSX"
                dlg.radXlVersionOld.Checked = True
                Assert.Equal("/data/a.xlsx.d/REPORT.xls", dlg.txtFilenameXls.Text)
                dlg.txtFilenameXls.Text = "/data/a.xls.d/REPORT.XLS"
                dlg.radXlVersionNew.Checked = True
                Assert.Equal("/data/a.xls.d/REPORT.xlsx", dlg.txtFilenameXls.Text)
                dlg.txtFilenameXls.Text = Xlsx
                ' Back on the real temp path, so that Save writes an actual .xls file.
                dlg.radXlVersionOld.Checked = True
                Assert.Equal(Xls, dlg.txtFilenameXls.Text)
                ' Answering returns the captions of the message boxes shown, and "No" declines the
                ' offer to open the written file.
                Assert.Equal({"Grid Exported"}, Answering(Sub() dlg.btnSave.PerformClick(), "No"))
                Assert.False(dlg.IsDisposed)
                ' .xls is an OLE2 compound file.
                Assert.Equal(New Byte() {&HD0, &HCF, &H11, &HE0}, File.ReadAllBytes(Xls).Take(4).ToArray)
                Assert.Equal(New String(,) {{"Name", "Age"}, {"Ann", "31"}, {"Bob", "42"}, {"Cleo", "27"}}, ReadCells(Xls))
                dlg.Close()
            End Using
        Finally
            ' File.Delete does not throw for a missing file, so this cleanup also works when the
            ' test stopped before writing either file.
            File.Delete(Xlsx)
            File.Delete(Xls)
        End Try
    End Sub

    <Fact>
    Public Sub XML_SaveWritesTheSheetAsATable()
        Dim Filename As String = TempName("Export", ".xml")
        Try
            Using frm As New DataManager
                LoadedGrid(frm)
                Dim dlg As ExportData = ClickOpening(Of ExportData)(frm.biExportSheet)
                ' Selecting the XML tab makes OK export through txtFilenameXML instead of the
                ' Excel name box.
                dlg.tabMain.SelectedTab = dlg.tbiXML
                dlg.txtFilenameXML.Text = Filename
                dlg.btnOk.PerformClick()
                Assert.True(dlg.IsDisposed)
            End Using

            Dim ds As New DataSet
            ' The file is read back with a plain DataSet, and the table carries the sheet's name,
            ' Sheet1.
            ds.ReadXml(Filename)
            Dim tbl As DataTable = ds.Tables("Sheet1")
            Assert.Equal({"Name", "Age"}, tbl.Columns.Cast(Of DataColumn).Select(Function(dc) dc.ColumnName))
            ' ItemArray values are compared through ToString, so the ages match as text whatever
            ' type ReadXml gives them.
            Assert.Equal({"Ann", "31", "Bob", "42", "Cleo", "27"}, tbl.Rows.Cast(Of DataRow).SelectMany(Function(dr) dr.ItemArray.Select(Function(v) v.ToString)))
        Finally
            File.Delete(Filename)
        End Try
    End Sub

    <Fact>
    Public Sub Text_EachColumnDividerPresetWritesItsLines()
        Dim Filename As String = TempName("Export", ".csv")
        ' The rows follow the order of the divider presets in cboTextColumns: comma, quoted comma,
        ' tab, semicolon, pipe.
        Dim Expected As String()() = {
            New String() {"Name,Age", "Ann,31", ",42", "Cleo,27"},
            New String() {"""Name"",""Age""", """Ann"",""31""", """"",""42""", """Cleo"",""27"""},
            New String() {"Name" & vbTab & "Age", "Ann" & vbTab & "31", vbTab & "42", "Cleo" & vbTab & "27"},
            New String() {"Name;Age", "Ann;31", ";42", "Cleo;27"},
            New String() {"Name|Age", "Ann|31", "|42", "Cleo|27"}}
        Try
            Using frm As New DataManager
                ' Bob's name is null: his line still starts with the divider.
                LoadedGrid(frm).grdData.SetUserData(2, 1, DBNull.Value)
                Dim dlg As ExportData = ClickOpening(Of ExportData)(frm.biExportSheet)
                dlg.tabMain.SelectedTab = dlg.tbiText
                dlg.txtFilenameTxt.Text = Filename
                Assert.Equal(Expected.Length, dlg.cboTextColumns.Items.Count)
                For Ix As Integer = 0 To Expected.Length - 1
                    ' Every preset rewrites the same file, and each pass checks the whole file's
                    ' lines.
                    dlg.cboTextColumns.SelectedIndex = Ix
                    dlg.btnSave.PerformClick()
                    ' The file ends with a blank line.
                    Assert.Equal(Expected(Ix).Concat({""}), File.ReadAllLines(Filename))
                Next
                Assert.False(dlg.IsDisposed)
                dlg.Close()
            End Using
        Finally
            File.Delete(Filename)
        End Try
    End Sub

    <Fact>
    Public Sub Save_KeepsTheDialogOpenWhenNothingWasWritten()
        ' TempName with an empty extension names a folder that is never created, so writing into
        ' it must fail.
        Dim Missing As String = Path.Combine(TempName("NoSuchDir", ""), "out.xlsx")
        Using frm As New DataManager
            LoadedGrid(frm)
            Dim dlg As ExportData = ClickOpening(Of ExportData)(frm.biExportSheet)

            ' A blank name: no message, no file.
            dlg.btnOk.PerformClick()
            ' With a blank name, OK neither writes a file nor closes the dialog.
            Assert.False(dlg.IsDisposed)

            ' A failed Excel export shows its error and leaves the dialog for a correction.
            dlg.txtFilenameXls.Text = Missing
            Assert.Equal({"Error Exporting Workbook"}, Answering(Sub() dlg.btnOk.PerformClick(), "OK"))
            Assert.False(dlg.IsDisposed)
            ' The failed export leaves no partial file behind.
            Assert.False(File.Exists(Missing))
            dlg.Close()
        End Using
    End Sub

End Class
