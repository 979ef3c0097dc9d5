' Manages a tabbed workspace in which each tab holds one DataGrid bound to a DataSheet. NewTab
' creates each tab and grid, and GetGrid finds a grid again by its sheet name. A workspace starts
' blank or is loaded from a saved project, an Excel workbook or an XML dataset, chosen by toolbar
' buttons or by the extension of the first command-line argument. Each loader clears the tabs with
' NewProject(False), adds one tab per sheet or table, and selects only the first. Save and export
' walk the tabs in order and look up each grid by its tab text. The find/replace toolbar shows the
' selected grid's column names and saved search state, and is refreshed on tab change and whenever
' a grid raises Populated.
Imports System.IO
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid
Imports BrareNex.Libraries
Imports BrareNex.SharedControls

Public Class DataManager
    ''' <summary>
    ''' Running counter used only to give each new tab and grid unique control names. It never goes
    ''' down, so names stay unique after tabs are removed; for example, the third tab ever created
    ''' gets tbiData_3 and grdData_3.
    ''' </summary>
    Private ctlCount As Integer = 0
    ''' <summary>
    ''' True only while NewProject clears all tabs, so tabMain_TabRemoved does not add a replacement
    ''' Sheet1 in the middle of that clear.
    ''' </summary>
    Private IsBusy As Boolean = False

    ''' <summary>
    ''' Always builds a blank Sheet1 workspace first. A command-line file replaces it only if the
    ''' file exists and has a recognised extension.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Icon = My.Resources.Apps_kexi
        ' Each find/replace button carries its mode as its CommandParameter. biFind_Click handles
        ' all three buttons and turns that value into a byte for FindReplace.
        biFind.CommandParameter = DataGrid.DoReplaceEnum.No
        biReplace.CommandParameter = DataGrid.DoReplaceEnum.Replace_One
        biReplaceAll.CommandParameter = DataGrid.DoReplaceEnum.Replace_All

        'Create one grid to start
        NewProject()

        'Handle any project we were passed in the path
        If My.Application.CommandLineArgs.Count > 0 AndAlso IO.File.Exists(My.Application.CommandLineArgs(0)) Then
            ' The extension test ignores case and surrounding spaces, so "Data.PRDMP" opens as a
            ' project. Any other extension is ignored and the blank workspace stays.
            If My.Application.CommandLineArgs(0).ToLower.Trim.EndsWith(".prdmp") Then
                OpenProject(My.Application.CommandLineArgs(0))
            ElseIf My.Application.CommandLineArgs(0).ToLower.Trim.EndsWith(".xlsx") Or My.Application.CommandLineArgs(0).ToLower.Trim.EndsWith(".xls") Then
                ' Both Excel extensions go to the same loader, which picks the file format from
                ' the extension itself.
                NewProject_FromExcel(My.Application.CommandLineArgs(0))
            ElseIf My.Application.CommandLineArgs(0).ToLower.Trim.EndsWith(".xml") Then
                NewProject_FromXML(My.Application.CommandLineArgs(0))
            End If
        End If
    End Sub
#Region "DataManager Handlers"
    Private Sub biNewProject_Click(sender As System.Object, e As System.EventArgs) Handles biNew_Blank.Click
        NewProject()
    End Sub
    ''' <summary>
    ''' Adds a sheet whose data comes from a connection the user builds. If the builder returns
    ''' Nothing (cancelled), the tabs are left unchanged.
    ''' </summary>
    Private Sub biNewSheet_Click(sender As System.Object, e As System.EventArgs) Handles biNewSheet.Click
        Try
            Cursor = Cursors.WaitCursor
            Application.DoEvents()

            Dim dbConn As dbConnection = dbConnectionBuilder.Show_Build(Nothing, dbConnection.ObjectiveEnum.MakeDataEdits, False, Me, True, False)
            If dbConn Is Nothing Then Exit Sub
            Dim strSheetName As String = "Sheet1"
            Dim Ix As Integer
            Dim blnLoopFlag As Boolean = True
            ' Searches for the first unused name, starting after the current tab count. With two
            ' tabs named Sheet1 and Sheet3, Ix starts at 2, Sheet3 is taken, so the new sheet
            ' becomes Sheet4. The check ignores case because GetGrid does.
            Ix = tabMain.Tabs.Count
            While blnLoopFlag
                Ix += 1
                strSheetName = "Sheet" & Ix.ToString.Trim
                blnLoopFlag = GetGrid(strSheetName) IsNot Nothing
            End While

            Dim sh_new As New DataSheet
            sh_new.SheetName = strSheetName
            sh_new.DataSource = dbConn

            'Put the source into the grid
            NewTab(sh_new)

        Catch ex As Exception

        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Copies the selected sheet into a new tab named "&lt;name&gt; (n)", using the smallest unused
    ''' n from 2 upward. For example, copying "Orders" when "Orders (2)" already exists gives
    ''' "Orders (3)".
    ''' </summary>
    Private Sub biCopySheet_Click(sender As Object, e As EventArgs) Handles biCopySheet.Click
        Try
            Dim grd_Old As DataGrid = GetGrid(tabMain.SelectedTab.Text)
            If grd_Old Is Nothing Then Exit Sub

            'make a new tab with objects copied from current one
            Dim Ix As Integer = 1
            Dim grd_New As DataGrid = Nothing
            Dim strNewSheetName As String = ""
            Do
                Ix += 1
                strNewSheetName = grd_Old.DataSheet.SheetName & " (" & Ix.ToString.Trim & ")"
                grd_New = GetGrid(strNewSheetName)
            Loop While grd_New IsNot Nothing
            ' The copy is not reloaded from its source (LoadData False). NewTab selects it by
            ' default, and its options dialog opens right away.
            NewTab(New DataSheet(grd_Old.DataSheet, strNewSheetName), False)
            GetGrid(strNewSheetName).ShowOptions()
        Catch ex As Exception
            ErrorBox.Show(ex, "Error Copying Sheet", Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Linear search over the tabs that matches sheet names ignoring case and surrounding spaces,
    ''' returning Nothing if no tab matches. It relies on NewTab having put the grid as the first
    ''' child of each tab's attached control. Callers pass tab text, which NewTab set from the sheet
    ''' name.
    ''' </summary>
    Private Function GetGrid(SheetName As String) As DataGrid
        'return the grid in the requested tab
        For Ix As Integer = 0 To tabMain.Tabs.Count - 1
            Dim grd As DataGrid = CType(tabMain.Tabs(Ix), DevComponents.DotNetBar.SuperTabItem).AttachedControl.Controls(0)
            If grd.DataSheet.SheetName.ToLower.Trim = SheetName.ToLower.Trim Then
                Return grd
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' With CreateFirstTab False, the caller must add tabs itself. The loaders do this, and their
    ''' Finally blocks fall back to a blank sheet if no tab was added.
    ''' </summary>
    Private Sub NewProject(Optional ByVal CreateFirstTab As Boolean = True)

        IsBusy = True
        tabMain.Tabs.Clear()
        IsBusy = False

        'Create one tab to start
        If CreateFirstTab Then
            Dim ds As New DataSheet
            ds.SheetName = "Sheet1"
            ' The starting sheet has no data source, so it is not loaded.
            NewTab(ds, False)
        End If
    End Sub

    ''' <summary>
    ''' LoadData True calls ReloadFromSource with tblData. The Excel and XML loaders pass a table
    ''' they have already read, while project loading and the sheet buttons pass Nothing.
    ''' </summary>
    Private Sub NewTab(ByRef Obj As DataSheet, Optional ByVal LoadData As Boolean = True, Optional ByVal SelectNewTab As Boolean = True, Optional ByVal tblData As DataTable = Nothing)
        'Create a new supertab and DataGrid
        Dim supertab1 As DevComponents.DotNetBar.SuperTabItem = tabMain.CreateTab(Obj.SheetName)
        Dim grd As New DataGrid
        grd.DataSheet = Obj
        grd.AttachedTab = supertab1
        ' GetGrid depends on this grid being control 0 of the tab's attached control.
        supertab1.AttachedControl.Controls.Add(grd)

        'settings for tabs and grids
        ctlCount += 1
        supertab1.Name = "tbiData_" & ctlCount.ToString.Trim
        grd.Name = "grdData_" & ctlCount.ToString.Trim
        grd.Dock = DockStyle.Fill

        ' Loaders pass Ix = 0 here, so only the first sheet they add is selected.
        If SelectNewTab Then tabMain.SelectedTab = supertab1

        'Add the events
        AddHandler grd.Populated, AddressOf Grid_Populated

        'Load the sheet contents
        If LoadData Then
            grd.ReloadFromSource(tblData)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the column list and restores the selected grid's saved search text, replace text
    ''' and column, so each sheet keeps its own search state. Grid_Populated also calls this
    ''' directly with Nothing arguments, which the handler never reads.
    ''' </summary>
    Private Sub tabMain_SelectedTabChanged(sender As System.Object, e As DevComponents.DotNetBar.SuperTabStripSelectedTabChangedEventArgs) Handles tabMain.SelectedTabChanged
        'Refresh the find options on the toolbar
        If tabMain.SelectedTab Is Nothing OrElse tabMain.SelectedTab.Text = "" Then Exit Sub
        Try
            Dim grd As DataGrid = GetGrid(tabMain.SelectedTab.Text)

            'column names
            cboColumnName.Items.Clear()
            ' The leading empty entry lets the column choice be set to blank. Column 0 of the grid
            ' is skipped, so the list starts at index 1.
            cboColumnName.Items.Add("")
            For Ix As Integer = 1 To grd.grdData.Cols.Count - 1
                cboColumnName.Items.Add(grd.grdData.Cols(Ix).Name)
            Next
            'search / replace text
            txtSearch.Text = grd.FindInfo.SearchText
            txtReplace.Text = grd.FindInfo.ReplaceWith
            cboColumnName.Text = grd.FindInfo.ColumnName
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Keeps at least one tab open: removing the last tab adds a blank Sheet1, except while
    ''' NewProject is clearing the tabs.
    ''' </summary>
    Private Sub tabMain_TabRemoved(sender As Object, e As DevComponents.DotNetBar.SuperTabStripTabRemovedEventArgs) Handles tabMain.TabRemoved
        If tabMain.Tabs.Count = 0 AndAlso Not IsBusy Then
            Dim tbNew As New DataSheet
            tbNew.SheetName = "Sheet1"
            NewTab(tbNew, False)
        End If
    End Sub
    Private Sub biSheetSettings_Click(sender As System.Object, e As System.EventArgs) Handles biSheetSettings.Click
        Dim grd As DataGrid = GetGrid(tabMain.SelectedTab.Text)
        If grd Is Nothing Then Exit Sub
        grd.ShowOptions()
    End Sub
    Private Sub biRefreshData_Click(sender As System.Object, e As System.EventArgs) Handles biRefreshData.Click, biRefreshData2.Click
        Try
            Cursor = Cursors.WaitCursor
            Application.DoEvents()
            GetGrid(tabMain.SelectedTab.Text).ReloadFromSource(Nothing)
        Catch ex As Exception

        Finally
            Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Will not remove the only tab, and asks for confirmation before removing any other.
    ''' </summary>
    Private Sub biRemoveSheet_Click(sender As System.Object, e As System.EventArgs) Handles biRemoveSheet.Click
        If tabMain.Tabs.Count <= 1 Then Exit Sub
        If Not tabMain.SelectedTab Is Nothing AndAlso MsgBox("Are you sure you want to delete the selected tab?", vbQuestion + vbYesNo, "Remove Sheet") = vbYes Then
            tabMain.Tabs.Remove(tabMain.SelectedTab)
        End If
    End Sub
    Private Sub biExportSheet_Click(sender As System.Object, e As System.EventArgs) Handles biExportSheet.Click
        GetGrid(tabMain.SelectedTab.Text).ShowExportData()
    End Sub
    Private Sub biGenerateSQL_Click(sender As System.Object, e As System.EventArgs) Handles biGenerateSQL.Click
        GetGrid(tabMain.SelectedTab.Text).ShowGenerateSQL()
    End Sub
    Private Sub biClose_Click(sender As System.Object, e As System.EventArgs) Handles biClose.Click
        Close()
    End Sub
    Private Sub biOpenProject_Click(sender As System.Object, e As System.EventArgs) Handles biOpenProject.Click, biOpenProject2.Click
        Try
            Cursor = Cursors.WaitCursor
            Application.DoEvents()

            Dim ofdFile As New OpenFileDialog With {.Title = "Open Data Project", .Filter = "SolsaDex Projects|*.PrDmp"}
            If ofdFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                OpenProject(ofdFile.FileName)
            End If
        Catch ex As Exception
            ErrorBox.Show(ex, "Error Opening Project", Me)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Yes loads each sheet from its source, No opens the sheets without data, and Cancel leaves
    ''' the current workspace untouched.
    ''' </summary>
    Private Sub OpenProject(Filename As String)
        Try
            'Ask whether or not they want to populate the grids from their source
            Dim Answer As MsgBoxResult = MsgBox("Would you like to populate the grids with data from the data sources?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, "Populate Grids")
            If Answer = MsgBoxResult.Cancel Then Exit Sub

            ' The file is read before NewProject clears the tabs. If the constructor throws, the
            ' current tabs survive and only the error is shown.
            Dim pfRead As New ProjectFile(Filename)
            NewProject(False)
            ' If reading the sheets fails after the clear, the Finally block restores a blank
            ' project.
            Dim arSources As List(Of DataSheet) = pfRead.GetDataSheets()
            For Ix As Integer = 0 To arSources.Count - 1
                ' The sheets are added in file order, and only the first one is selected.
                NewTab(arSources(Ix), Answer = MsgBoxResult.Yes, Ix = 0)
            Next

        Catch ex As Exception
            ErrorBox.Show(ex, "Error Opening Project", Nothing)
        Finally
            'If left with nothing, create a new tab
            If tabMain.Tabs.Count = 0 Then NewProject()
        End Try
    End Sub
    ''' <summary>
    ''' Collects the DataSheet of every tab in tab order and writes them all through
    ''' ProjectFile.SaveTo. Cancelling the dialog does nothing.
    ''' </summary>
    Private Sub biSaveProject_Click(sender As System.Object, e As System.EventArgs) Handles biSaveProject.Click
        Try
            Dim sfFile As New SaveFileDialog With {.Title = "Save Data Project", .Filter = "SolsaDex Projects|*.PrDmp"}
            If sfFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                Cursor = Cursors.WaitCursor
                Application.DoEvents()

                'Create a project file instance to hold the data sheets and supporting objects
                Dim pfWrite As New ProjectFile
                For Ix As Integer = 0 To tabMain.Tabs.Count - 1
                    pfWrite.Add(GetGrid(tabMain.Tabs(Ix).Text).DataSheet)
                Next
                pfWrite.SaveTo(sfFile.FileName)
            End If
        Catch ex As Exception
            ErrorBox.Show(ex, "Error Saving Project", Me)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub biLoadFrom_Click(sender As Object, e As EventArgs) Handles biLoadFrom.Click
        Try
            Cursor = Cursors.WaitCursor
            Application.DoEvents()

            Dim dbConn As dbConnection = dbConnectionBuilder.Show_Build(Nothing, dbConnection.ObjectiveEnum.MakeDataEdits, False, Me, True, False)
            If dbConn Is Nothing Then Exit Sub
            ' Replaces the selected grid's contents using a newly built connection. A cancelled
            ' builder leaves the grid as it was.
            GetGrid(tabMain.SelectedTab.Text).Populate(dbConn, True)
        Catch ex As Exception
            ErrorBox.Show(ex, "Error Loading Data", Me)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub biAddData_Click(sender As Object, e As EventArgs) Handles biAddData_Common.Click
        Try
            Cursor = Cursors.WaitCursor
            Application.DoEvents()

            ' The prompt opens modeless and is bound to the selected grid, so the toolbar stays
            ' usable while it is open.
            Dim apForm As New AddDataPrompt(Me.GetGrid(tabMain.SelectedTab.Text))
            apForm.Show()

        Catch ex As Exception
            ErrorBox.Show(ex, "Error Loading Data", Me)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Writes one worksheet per tab. All worksheets are created in a single Workbooks.Create call
    ''' with names in tab order, so worksheet Ix pairs with arGrids(Ix).
    ''' </summary>
    Private Sub biProjectExportExcel_Click(sender As Object, e As EventArgs) Handles biProjectExportExcel.Click
        Dim xlEng As Syncfusion.XlsIO.ExcelEngine = Nothing
        Dim strFilename As String = ""
        Dim xlApp As Syncfusion.XlsIO.IApplication = Nothing
        Dim xlbk As Syncfusion.XlsIO.IWorkbook = Nothing
        Dim xlsh As Syncfusion.XlsIO.IWorksheet = Nothing

        Try
            Dim sfFile As New SaveFileDialog With {.Title = "Export To Excel", .Filter = "MS Excel 2007-2013 Workbook|*.xlsx|Excel 97-2003 Workbook|*.xls"}
            If sfFile.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub

            Cursor = Cursors.WaitCursor
            Application.DoEvents()
            strFilename = sfFile.FileName
            xlEng = New Syncfusion.XlsIO.ExcelEngine
            xlApp = xlEng.Excel
            xlApp.UseFastRecordParsing = True
            xlApp.CompressionLevel = Syncfusion.Compression.CompressionLevel.Normal

            Dim arNames As New List(Of String)
            Dim arGrids As New List(Of DataGrid)
            For Ix As Integer = 0 To tabMain.Tabs.Count - 1
                Dim grd As DataGrid = GetGrid(tabMain.Tabs(Ix).Text)
                arNames.Add(grd.DataSheet.SheetName)
                arGrids.Add(grd)
            Next
            xlbk = xlApp.Workbooks.Create(arNames.ToArray)

            ' A name ending in ".xls" gets the 97-2003 format. ".xlsx" does not end with ".xls",
            ' so it and any other name get the 2010 format.
            If strFilename.ToLower.Trim.EndsWith(".xls") Then
                xlbk.Version = Syncfusion.XlsIO.ExcelVersion.Excel97to2003
            Else
                xlbk.Version = Syncfusion.XlsIO.ExcelVersion.Excel2010
            End If
            For Ix As Integer = 0 To arNames.Count - 1
                xlsh = xlbk.Worksheets(Ix)
                xlsh.IsStringsPreserved = False
                arGrids(Ix).SaveWorksheet(xlsh, True)
            Next

            xlbk.SaveAs(strFilename)
            xlbk.Close()
            If MsgBox("Project contents has been exported to an Excel Workbook.  Open it now?", vbQuestion + vbYesNo, "Save Complete") = vbYes Then Process.Start(strFilename)

        Catch ex As Exception
            ErrorBox.Show(ex, "Error Exporting Project", Me)

        Finally
            ' The engine is disposed whether the export succeeded or failed.
            ' ThrowNotSavedOnDestroy is cleared so disposing an unsaved workbook after an error
            ' does not throw again.
            If Not xlEng Is Nothing Then
                xlEng.ThrowNotSavedOnDestroy = False
                xlEng.Dispose()
            End If

            xlApp = Nothing
            xlEng = Nothing
            Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub biProjectExportXML_Click(sender As Object, e As EventArgs) Handles biProjectExportXML.Click
        Dim strFilename As String = ""
        Try
            Dim sfFile As New SaveFileDialog With {.Title = "Export To XML", .Filter = "XML Files|*.xml"}
            If sfFile.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub

            Cursor = Cursors.WaitCursor
            Application.DoEvents()
            strFilename = sfFile.FileName

            ' Each grid's table is added to one DataSet and written as a single file.
            ' NewProject_FromXML reads this shape back as one tab per table.
            Dim oDS As New DataSet("SolsaDex_Export")
            For Ix As Integer = 0 To tabMain.Tabs.Count - 1
                Dim grd As DataGrid = GetGrid(tabMain.Tabs(Ix).Text)
                oDS.Tables.Add(grd.ToDataTable())
            Next
            oDS.WriteXml(strFilename)
            If MsgBox("Project contents has been exported to XML.  Open it now?", vbQuestion + vbYesNo, "Save Complete") = vbYes Then Process.Start(strFilename)

        Catch ex As Exception
            ErrorBox.Show(ex, "Error Exporting Project", Me)

        Finally
            Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' The sheet name is compared to the selected tab's text case-sensitively. Grids in hidden tabs
    ''' do not refresh the toolbar.
    ''' </summary>
    Private Sub Grid_Populated(sender As DataGrid, e As EventArgs)
        'Refresh the find lists if this is the currently shown tab
        Try
            If sender.DataSheet.SheetName = tabMain.SelectedTab.Text Then
                tabMain_SelectedTabChanged(Nothing, Nothing)
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub biAbout_Click(sender As System.Object, e As System.EventArgs) Handles biAbout.Click
        AboutBox.Show()
    End Sub
#End Region

#Region "FIND & REPLACE HANDLERS"
    ''' <summary>
    ''' One handler serves all three buttons, and the mode comes from the button's CommandParameter.
    ''' When FindReplace returns Nothing, the current cell stays where it is; otherwise the cursor
    ''' moves to the matching cell and scrolls it into view.
    ''' </summary>
    Private Sub biFind_Click(sender As System.Object, e As System.EventArgs) Handles biFind.Click, biReplaceAll.Click, biReplace.Click
        Try
            'Use this do determine find / replace action and do it
            Dim grd As DataGrid = GetGrid(tabMain.SelectedTab.Text)
            Dim rci As RowColEventArgs = grd.FindReplace(txtSearch.Text, cboColumnName.Text, CByte(sender.CommandParameter), txtReplace.Text, False)
            If rci Is Nothing Then Exit Sub

            'show the row where the result is
            grd.grdData.Row = rci.Row
            grd.grdData.Col = rci.Col
            grd.grdData.ShowCell(rci.Row, rci.Col)
        Catch ex As Exception

        End Try
    End Sub
#End Region

    Private Sub biNew_FromExcel_Click(sender As System.Object, e As System.EventArgs) Handles biNew_FromExcel.Click
        Dim openFileDialog1 As New OpenFileDialog With {.Title = "Open Excel Workbook", .Filter = "Excel Workbooks|*.xlsx;*.xls"}
        If openFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            NewProject_FromExcel(openFileDialog1.FileName)
        End If
    End Sub
    ''' <summary>
    ''' Reads each worksheet's used range into a DataTable, using the first row as column names and
    ''' computed values in place of formulas. Each worksheet becomes a tab whose source is this
    ''' workbook, with SqlSelect set to the worksheet name so later reloads can go back to the file.
    ''' </summary>
    Private Sub NewProject_FromExcel(Filename As String)
        Dim xReader As Syncfusion.XlsIO.ExcelEngine = Nothing
        Try
            Cursor = Cursors.WaitCursor
            Application.DoEvents()

            'record into memeory and import to datat list
            xReader = New Syncfusion.XlsIO.ExcelEngine
            Dim xVersion As Syncfusion.XlsIO.ExcelVersion = Syncfusion.XlsIO.ExcelVersion.Excel2010
            ' EndsWith(".xls") does not match ".xlsx", so .xlsx files keep the 2010 format.
            If Filename.ToLower.Trim.EndsWith(".xls") Then xVersion = Syncfusion.XlsIO.ExcelVersion.Excel97to2003

            'Load workbook
            Dim appXls As Syncfusion.XlsIO.IApplication = xReader.Excel
            Dim workbookRead As Syncfusion.XlsIO.IWorkbook = appXls.Workbooks.Open(Filename, xVersion)

            'Create a project and read the individual sheets
            NewProject(False)
            For Ix As Integer = 0 To workbookRead.Worksheets.Count - 1
                Dim dt As DataTable = workbookRead.Worksheets(Ix).ExportDataTable(workbookRead.Worksheets(Ix).UsedRange, Syncfusion.XlsIO.ExcelExportDataTableOptions.ColumnNames Or Syncfusion.XlsIO.ExcelExportDataTableOptions.ComputedFormulaValues)
                Dim ds As New DataSheet With {.SheetName = workbookRead.Worksheets(Ix).Name}
                ds.DataSource = New dbConnection(DataSourceTypeEnum.MSExcel, Filename) With {.SqlSelect = ds.SheetName}
                ' The table already read is handed to the grid, so the grid does not read the
                ' workbook a second time here.
                NewTab(ds, True, Ix = 0, dt)
            Next

        Catch ex As Exception
            ErrorBox.Show(ex, "Error Loading Data", Me)
        Finally
            ' The engine is released on both success and failure, without the not-saved exception,
            ' since the workbook was only read.
            If xReader IsNot Nothing Then
                xReader.ThrowNotSavedOnDestroy = False
                xReader.Dispose()
            End If

            'If left with nothing, create a new tab
            If tabMain.Tabs.Count = 0 Then
                ' Fallback sheet with no data source, used when the workbook yielded no worksheets
                ' or failed after the clear.
                NewTab(New DataSheet With {.SheetName = "Sheet1"}, True)
            End If
            Cursor = Cursors.Default

        End Try
    End Sub

    Private Sub biNew_FromXML_Click(sender As System.Object, e As System.EventArgs) Handles biNew_FromXML.Click
        Dim openFileDialog1 As New OpenFileDialog With {.Title = "Open XML Dataset", .Filter = "XML Files|*.xml"}
        If openFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            NewProject_FromXML(openFileDialog1.FileName)
        End If
    End Sub
    ''' <summary>
    ''' Loads every table of an XML dataset as its own tab. DTDs are ignored and no external
    ''' resolver is used while reading.
    ''' </summary>
    Private Sub NewProject_FromXML(Filename As String)
        Try
            Cursor = Cursors.WaitCursor
            Application.DoEvents()

            Dim ds As New DataSet
            Dim xrSettings As New Xml.XmlReaderSettings With {.DtdProcessing = Xml.DtdProcessing.Ignore, .XmlResolver = Nothing}
            Using xrFile As Xml.XmlReader = Xml.XmlReader.Create(Filename, xrSettings)
                ds.ReadXml(xrFile)
            End Using

            'Create a project and read the individual sheets
            NewProject(False)
            For Ix As Integer = 0 To ds.Tables.Count - 1
                ' Copy gives each grid its own table, outside the DataSet that was read.
                Dim dt As DataTable = ds.Tables(Ix).Copy
                Dim cds As New DataSheet With {.SheetName = dt.TableName}
                ' The source records the XML file and the table name, marked as a DataTable
                ' source.
                cds.DataSource = New dbConnection(DataSourceTypeEnum.DataTable, Filename) With {.SqlSelect = cds.SheetName}
                NewTab(cds, True, Ix = 0, dt)
            Next


        Catch ex As Exception
            ErrorBox.Show(ex, "Error Loading Data", Me)
        Finally
            'If left with nothing, create a new tab
            If tabMain.Tabs.Count = 0 Then
                NewTab(New DataSheet With {.SheetName = "Sheet1"}, True)
            End If
            Cursor = Cursors.Default
        End Try
    End Sub

End Class
