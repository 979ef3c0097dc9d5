' Shows a table of data in a flex grid whose row 0 and column 0 are fixed headers, and exports the
' grid as SQL, CSV, Excel, a DataTable or XML. Each data cell holds its display text as cell data
' and its raw value, DBNull included, as UserData. Populate replaces all contents and AddData
' appends or merges rows, both reading through DataSheet.ReadData. The SQL, CSV and DataTable
' exports read UserData back, and SQL generation follows DataSheet.Mappings. Edits, Ctrl+0 and
' find-replace write to both stores so the exports see the change, and the side forms receive this
' control and are cached until they close.
Imports C1.Win.C1FlexGrid
Imports BrareNex.Libraries.CommonMod_Data
Imports System.ComponentModel
Imports System.IO
Imports BrareNex.SharedControls
Imports BrareNex.Libraries
Imports DevComponents.DotNetBar

Public Class DataGrid

    ''' <summary>
    ''' Starts with only the fixed header row and column, so the count label reads 0 rows and 0
    ''' columns. IsLoading is cleared last, so RowColChange leaves the position labels alone until
    ''' construction is done.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.grdData.Rows.Count = 1
        Me.grdData.Cols.Count = 1

        DoCounts()

        IsLoading = False
    End Sub

    ''' <summary>
    ''' Hidden from designer serialization, so the designer does not write the DataSheet's contents
    ''' into the hosting form's code.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataSheet As New DataSheet
    Friend Property AttachedTab As SuperTabItem = Nothing

    ''' <summary>
    ''' FindReplace stores its last SearchText, ColumnName and ReplaceWith here. FilterApplied is
    ''' not set anywhere in this class.
    ''' </summary>
    Public Property FindInfo As New FindInfoClass
    Public Class FindInfoClass
        Public Property SearchText As String = ""
        Public Property ColumnName As String = ""
        Public Property ReplaceWith As String = ""
        Public Property FilterApplied As Boolean = False
    End Class

    ''' <summary>
    ''' Each side form is created on first show and reused. SubForm_FormClosed sets its field back
    ''' to Nothing, so the next show builds a fresh form.
    ''' </summary>
    Private frmOptions As ManageDataSheet = Nothing
    Private frmGenerateSql As GenerateSQL = Nothing
    Private frmExport As ExportData = Nothing
    ''' <summary>
    ''' True until the constructor finishes; RowColChange does nothing while it is set.
    ''' </summary>
    Private IsLoading As Boolean = True


#Region " Public Methods "

    ''' <summary>
    ''' When a table is given, mappings are rebuilt from it and the grid is filled directly.
    ''' Otherwise the sheet's DataSource is read again, with MergeDataset as the merge flag.
    ''' </summary>
    Public Sub ReloadFromSource(Optional ByVal Tbl As DataTable = Nothing)
        If Tbl IsNot Nothing Then
            Me.DataSheet.LoadMappings(Tbl)
            Populate(Tbl)
        Else
            Populate(Me.DataSheet.DataSource, DataSheet.MergeDataset)
        End If
    End Sub

    ''' <summary>
    ''' ReadData runs on a thread-pool thread while this thread keeps pumping messages, so the
    ''' window still repaints during a long read. Any error, including one raised inside ReadData,
    ''' is shown in an ErrorBox instead of being passed to the caller, and the cursor is restored in
    ''' every case.
    ''' </summary>
    Public Sub Populate(ByVal cn As dbConnection, Optional ByVal Merge As Boolean = True)
        Try
            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()

            Dim FN As New ReadDataDelegate(AddressOf DataSheet.ReadData)
            ' BeginInvoke starts ReadData asynchronously. The loop spins on DoEvents until
            ' IsCompleted turns true.
            Dim ar As IAsyncResult = FN.BeginInvoke(cn, Merge, Nothing, Nothing)
            While Not ar.IsCompleted
                System.Windows.Forms.Application.DoEvents()
            End While

            ' EndInvoke returns the table that ReadData built. If ReadData threw, EndInvoke throws
            ' the same exception here, and the Catch below handles it.
            Dim Tbl As DataTable = FN.EndInvoke(ar)

            Me.DataSheet.LoadMappings(Tbl)

            Populate(Tbl)

        Catch ex As Exception
            ErrorBox.Show(ex, "Error Reading from Source", Nothing)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Matches the two-argument ReadData call, so BeginInvoke and EndInvoke can be used on it.
    ''' </summary>
    Private Delegate Function ReadDataDelegate(ByVal cn As dbConnection, ByVal Merge As Boolean) As DataTable

    ''' <summary>
    ''' Raised only at the end of Populate(DataTable). AddData does not raise it.
    ''' </summary>
    Public Event Populated(ByVal sender As DataGrid, ByVal e As EventArgs)

    ''' <summary>
    ''' Replaces everything in the grid with Tbl. Grid column i and row i map to table column and
    ''' row i - 1, because index 0 is the fixed header on both axes. The method ends by updating the
    ''' counts and raising Populated.
    ''' </summary>
    Public Sub Populate(ByVal Tbl As DataTable)
        'Turn off grid refreshing
        grdData.BeginUpdate()

        ' Shrinking to one data column and one data row first drops every older column and row.
        ' The header text of the one column left is then blanked before the grid grows again.
        grdData.Cols.Count = 2
        grdData.Rows.Count = 2
        grdData.SetData(0, 1, "")

        ' The extra 1 on each axis is for the fixed header. For example, a table with 3 columns
        ' and 10 rows gives Cols.Count 4 and Rows.Count 11.
        grdData.Cols.Count = 1 + Tbl.Columns.Count
        grdData.Rows.Count = 1 + Tbl.Rows.Count

        For ColIndx As Integer = 1 To grdData.Cols.Count - 1
            grdData.Cols(ColIndx).Caption = Tbl.Columns(ColIndx - 1).ColumnName
            ' The caption is always the table column name. The Name is set only if no grid column
            ' already has that name, so lookups by name (IndexOf, Contains, GetDataDisplay) find
            ' the first column that has it.
            If Not grdData.Cols.Contains(Tbl.Columns(ColIndx - 1).ColumnName) Then
                grdData.Cols(ColIndx).Name = Tbl.Columns(ColIndx - 1).ColumnName
            End If
            ' Every column is typed String because cell data holds display text. The typed value
            ' lives in UserData.
            grdData.Cols(ColIndx).DataType = GetType(String)
        Next

        'Populate the Grid
        For RowIndx As Integer = 0 To Tbl.Rows.Count - 1
            For ColIndx As Integer = 0 To Tbl.Columns.Count - 1
                ' Cell data gets the value through IsNull, with the sheet's NullDisplayText as the
                ' replacement. UserData keeps the table's raw value, which the SQL, CSV and
                ' DataTable exports read.
                grdData.SetData(RowIndx + 1, ColIndx + 1, IsNull(Tbl.Rows(RowIndx).Item(ColIndx), Me.DataSheet.NullDisplayText))
                grdData.SetUserData(RowIndx + 1, ColIndx + 1, Tbl.Rows(RowIndx).Item(ColIndx))
            Next
        Next

        'Autosets for columns
        grdData.AutoSizeCols()

        'Turn grid refreshing back on
        grdData.EndUpdate()

        ' Runs after EndUpdate, so the label shows the final size.
        DoCounts()

        RaiseEvent Populated(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Adds rows read from cn below the existing ones. When CheckPK is set, a source row whose
    ''' fldSourcePK value, trimmed and lowercased, matches an existing fldGridPK display value
    ''' overwrites that grid row instead of being appended. CheckNewDuplicates also records appended
    ''' keys, so later source rows with the same key overwrite the row just appended.
    ''' </summary>
    Public Sub AddData(ByVal cn As dbConnection, Optional ByVal MergeOption As MissingSchemaAction = MissingSchemaAction.Ignore, Optional ByVal CheckPK As Boolean = False, Optional ByVal CheckNewDuplicates As Boolean = False, Optional ByVal fldGridPK As String = "", Optional ByVal fldSourcePK As String = "")
        Try
            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()

            ' Always reads with merge on and MissingSchemaAction.Ignore. MergeOption only controls
            ' whether unknown columns are added to the grid below.
            Dim Tbl As DataTable = DataSheet.ReadData(cn, True, MissingSchemaAction.Ignore)

            'Turn off grid refreshing
            grdData.BeginUpdate()

            ' Only with MissingSchemaAction.Add are source columns missing from the grid added as
            ' new String columns. With any other option those columns are skipped in the copy
            ' loop, since IndexOf returns -1 for them.
            If MergeOption = MissingSchemaAction.Add Then
                'Add columns to grid
                For col As Integer = 0 To Tbl.Columns.Count - 1
                    If Not grdData.Cols.Contains(Tbl.Columns(col).ColumnName) Then
                        Dim rcGrid As C1.Win.C1FlexGrid.Column = grdData.Cols.Add
                        rcGrid.Name = Tbl.Columns(col).ColumnName
                        rcGrid.DataType = GetType(String)
                        rcGrid.Caption = Tbl.Columns(col).ColumnName
                        rcGrid = Nothing

                        'Add Field Mapping
                        Dim Map As New ColumnMapping(Tbl.Columns(col).ColumnName, "", IsIn(ToSqlDbType(Tbl.Columns(col).DataType), {SqlDbType.VarChar, SqlDbType.Text, SqlDbType.DateTime}))
                        If Not DataSheet.Mappings.Contains(Map.Key) Then
                            DataSheet.Mappings.Add(Map)
                        End If
                    End If
                Next
            End If

            Dim pkValues As New List(Of String)
            If CheckPK Then
                'Create cache of values from new data
                For Row As Integer = 1 To grdData.Rows.Count - 1
                    pkValues.Add(grdData.GetDataDisplay(Row, fldGridPK).ToLower.Trim)
                Next
            End If

            ' The grid grows by every source row up front and LastFilledRow tracks the last
            ' filled row, so the unfilled rows at the end always equal the source rows still to
            ' come. For example, with 10 data rows (Rows.Count 11) and 3 source rows of which one
            ' matches, the count goes to 14, the two new rows land in 11 and 12, and the matched
            ' row's spare row is removed, leaving 13.
            Dim LastFilledRow As Integer = grdData.Rows.Count - 1
            grdData.Rows.Count += Tbl.Rows.Count
            For OldRow As Integer = 0 To Tbl.Rows.Count - 1
                Dim NewRow As Integer = LastFilledRow + 1 + OldRow
                If CheckPK Then
                    Dim PKValue As String = IsNull(Tbl.Rows(OldRow).Item(fldSourcePK), "").ToString.Trim.ToLower
                    ' IndexOf gives -1 for an unknown key, so NewRow becomes 0 and means "append".
                    ' For example, a key found at cache index 4 targets grid row 5.
                    NewRow = pkValues.IndexOf(PKValue) + 1

                    ' The appended row takes the next spare row. With CheckNewDuplicates, its key
                    ' is added to the cache at index LastFilledRow - 1, which keeps the
                    ' index-to-row offset of 1.
                    If NewRow = 0 Then
                        LastFilledRow += 1
                        NewRow = LastFilledRow
                        If CheckNewDuplicates Then pkValues.Add(PKValue)
                    Else
                        ' A matched row uses an existing row, so one spare row at the end is no
                        ' longer needed and is removed.
                        grdData.Rows.Remove(grdData.Rows.Count - 1)
                    End If
                End If

                For OldCol As Integer = 0 To Tbl.Columns.Count - 1
                    ' Columns are matched by name, not by position. A source column with no grid
                    ' column of that name gets -1 and is skipped.
                    Dim NewCol As Integer = grdData.Cols.IndexOf(Tbl.Columns(OldCol).ColumnName)
                    If NewCol >= 0 Then
                        grdData.SetData(NewRow, NewCol, IsNull(Tbl.Rows(OldRow).Item(OldCol), Me.DataSheet.NullDisplayText))
                        grdData.SetUserData(NewRow, NewCol, Tbl.Rows(OldRow).Item(OldCol))
                    End If
                Next

            Next

        Catch ex As Exception
            ' Rows and columns filled before the error stay in the grid.
            ErrorBox.Show(ex, "Error Adding Data", Me.ParentForm)

        Finally
            ' EndUpdate is in the Finally block so redrawing comes back on even after an error.
            grdData.EndUpdate()

            DoCounts()

            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

#Region " Grid events "

    Private Sub grdData_AfterDeleteRow(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdData.AfterDeleteRow
        DoCounts()
    End Sub

    ''' <summary>
    ''' Copies the edited value into UserData so the exports see the edit. In columns typed String,
    ''' the stored value is the edited text, not the value's original type.
    ''' </summary>
    Private Sub grdData_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdData.AfterEdit
        grdData.SetUserData(e.Row, e.Col, grdData.GetData(e.Row, e.Col))
    End Sub

    Private Sub grdData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdData.KeyDown
        ' Stops when the cursor is on the fixed header row or column, or no cell is current.
        If grdData.Row <= 0 Or grdData.Col <= 0 Then
            Exit Sub
        End If

        ' Ctrl+0 marks the cell as null: the display shows NullDisplayText and UserData becomes
        ' DBNull. SQL export then uses the mapping's NullSQL for it, and ToDataTable gives DBNull.
        If e.Control AndAlso e.KeyCode = Keys.D0 Then
            grdData.SetData(grdData.Row, grdData.Col, Me.DataSheet.NullDisplayText)
            grdData.SetUserData(grdData.Row, grdData.Col, DBNull.Value)
        End If
    End Sub

    Private Sub grdData_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdData.RowColChange
        If IsLoading Then Exit Sub

        lblRow.Text = grdData.Row.ToString.Trim
        ' Shows the column's Name in brackets, for example [Price], or its index when the column
        ' has no name.
        Dim ColText As String = grdData.Cols(grdData.Col).Name
        If ColText.Trim = "" Then
            ColText = grdData.Col.ToString.Trim
        Else
            ColText = "[" & ColText & "]"
        End If
        lblColumn.Text = ColText
    End Sub

    Private Sub DoCounts()
        ' Subtracts the fixed row and column. For example, Rows.Count 11 and Cols.Count 4 show "10
        ' Rows, 3 Columns".
        lblCounts.Text = FormatStr("{0} Rows, {1} Columns", grdData.Rows.Count - 1, grdData.Cols.Count - 1)
    End Sub

    Private Sub biRowDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biRowDelete.Click
        ' Row 0 is the fixed header, and a negative row means no current row.
        If grdData.Row <= 0 Then
            Exit Sub
        End If

        grdData.Rows.Remove(grdData.Row)
        DoCounts()
    End Sub

    Private Sub biColDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biColDelete.Click
        ' Column 0 is the fixed header, and a negative column means no current column.
        If grdData.Col <= 0 Then
            Exit Sub
        End If

        grdData.Cols.Remove(grdData.Col)
        DoCounts()
    End Sub

#End Region

#Region " Side Forms "

    ''' <summary>
    ''' Reuses the cached form when one is open. The FormClosed handler clears the field, so a
    ''' closed form is never shown again.
    ''' </summary>
    Public Sub ShowOptions()
        If frmOptions Is Nothing Then
            frmOptions = New ManageDataSheet(Me)
            AddHandler frmOptions.FormClosed, AddressOf SubForm_FormClosed
            System.Windows.Forms.Application.DoEvents()
        End If

        frmOptions.Show()
    End Sub

    Public Sub ShowExportData()
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        If frmExport Is Nothing Then
            frmExport = New ExportData(Me)
            AddHandler frmExport.FormClosed, AddressOf SubForm_FormClosed
            System.Windows.Forms.Application.DoEvents()
        End If

        frmExport.Show()

        Me.Cursor = Cursors.Default
    End Sub

    Public Sub ShowGenerateSQL()
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        If frmGenerateSql Is Nothing Then
            frmGenerateSql = New GenerateSQL(Me)
            AddHandler frmGenerateSql.FormClosed, AddressOf SubForm_FormClosed
            System.Windows.Forms.Application.DoEvents()
        End If

        frmGenerateSql.Show()

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub SubForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        ' sender is typed Object, so Name is read through late binding. The branches compare form
        ' names, and the first cached form whose name matches is the one cleared.
        If frmOptions IsNot Nothing AndAlso sender.Name = frmOptions.Name Then
            frmOptions = Nothing

        ElseIf frmGenerateSql IsNot Nothing AndAlso sender.Name = frmGenerateSql.Name Then
            frmGenerateSql = Nothing

        ElseIf frmExport IsNot Nothing AndAlso sender.Name = frmExport.Name Then
            frmExport = Nothing
        End If
    End Sub

#End Region

#Region " Generate SQL "

    ''' <summary>
    ''' Writes one statement per data row to Filename, which StreamWriter creates or overwrites, and
    ''' then writes a blank line. Rows that yield an empty statement are skipped. Errors go up to
    ''' the caller after the writer is closed.
    ''' </summary>
    Public Sub GenerateSQL(ByVal Filename As String, ByVal Tablename As String, ByVal PrimaryKey As String, ByVal InsertPK As Boolean, ByVal Action As SqlGenerateActionEnum, Optional ByVal SelectionOnly As Boolean = False)
        Dim rwStart As Integer = 1
        Dim rwEnd As Integer = grdData.Rows.Count - 1
        ' The selection range is used only if SelectionOnly is set and a data row is current.
        ' Otherwise every data row from 1 to the last is used.
        If SelectionOnly AndAlso grdData.Row > 0 Then
            rwStart = grdData.Selection.TopRow
            rwEnd = grdData.Selection.BottomRow
        End If

        Dim sw As StreamWriter = Nothing
        Try
            sw = New StreamWriter(Filename)
            For RowIndx As Integer = rwStart To rwEnd
                Dim ln As String = GenerateSqlStatement(RowIndx, Tablename, PrimaryKey, InsertPK, Action)
                If ln <> "" Then
                    sw.WriteLine(ln)
                End If
            Next
            sw.WriteLine("")
            sw.Flush()

        Catch ex As Exception
            Throw ex
        Finally
            If sw IsNot Nothing Then
                sw.Close()
            End If

            sw = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Builds the same statements as the file overload, over the same rows, but returns them as a
    ''' list that ends with an empty string.
    ''' </summary>
    Public Function GenerateSQL(ByVal Tablename As String, ByVal PrimaryKey As String, ByVal InsertPK As Boolean, ByVal Action As SqlGenerateActionEnum, Optional ByVal SelectionOnly As Boolean = False) As List(Of String)
        Dim lst As New List(Of String)

        Dim rwStart As Integer = 1
        Dim rwEnd As Integer = grdData.Rows.Count - 1
        If SelectionOnly AndAlso grdData.Row > 0 Then
            rwStart = grdData.Selection.TopRow
            rwEnd = grdData.Selection.BottomRow
        End If

        For RowIndx As Integer = rwStart To rwEnd
            Dim ln As String = GenerateSqlStatement(RowIndx, Tablename, PrimaryKey, InsertPK, Action)
            If ln <> "" Then
                lst.Add(ln)
            End If
        Next
        lst.Add("")

        Return lst
    End Function

    ''' <summary>
    ''' Builds one INSERT or UPDATE statement for a grid row from DataSheet.Mappings, in mapping
    ''' order. It returns an empty string when no mapped value is left, when an UPDATE has no key
    ''' value, or for any action other than Insert or Update, because only those two branches add to
    ''' sqlVals.
    ''' </summary>
    Private Function GenerateSqlStatement(ByVal Row As Integer, ByVal Tablename As String, ByVal PrimaryKey As String, ByVal InsertPK As Boolean, ByVal Action As SqlGenerateActionEnum) As String
        Dim sqlFlds As String = ""
        Dim sqlVals As String = ""
        Dim sqlWhere As String = ""

        Dim ColIndex As Integer
        Dim ColValue As String
        Dim ColName As String

        Dim df As DataSheet = Me.DataSheet
        ' An empty table name or key falls back to the sheet's SQL settings. InsertPK is replaced
        ' only when the key itself is defaulted.
        If Tablename = "" Then Tablename = df.SqlTableName
        If PrimaryKey = "" Then
            PrimaryKey = df.SqlPrimaryKeyColumn
            InsertPK = df.SqlPrimaryKeyInsertable
        End If

        For MapIndx As Integer = 0 To df.Mappings.Count - 1
            If df.Mappings(MapIndx).TargetName.Trim = "" Then Continue For

            Dim Comma As String = ""
            ' The comma depends on whether any value was appended before this mapping. Mappings
            ' that are skipped later do not leave a stray separator.
            If sqlVals <> "" Then Comma = ", "

            ' NullSQL is used when the column is not found or the cell's UserData is DBNull or
            ' unset. If NullSQL is also empty, the column is left out entirely.
            ColValue = df.Mappings(MapIndx).NullSQL
            ColIndex = df.Mappings(MapIndx).SourceIndex
            ' A SourceName wins over SourceIndex. An unknown SourceName gives -1 from IndexOf, and
            ' the NullSQL value is kept.
            If df.Mappings(MapIndx).SourceName <> "" Then
                ColIndex = grdData.Cols.IndexOf(df.Mappings(MapIndx).SourceName)
            End If
            ' Index 0 is the fixed header column, so it is never read as data.
            If ColIndex > 0 Then
                If Not IsDBNull(grdData.GetUserData(Row, ColIndex)) AndAlso grdData.GetUserData(Row, ColIndex) IsNot Nothing Then
                    If df.Mappings(MapIndx).UseQuotes Then
                        ' Single quotes are doubled and the value is trimmed inside the quotes.
                        ' For example, O'Neil becomes 'O''Neil'.
                        ColValue = "'" & grdData.GetUserData(Row, ColIndex).ToString.Replace("'", "''").Trim & "'"
                    Else
                        ColValue = grdData.GetUserData(Row, ColIndex).ToString.Trim
                    End If
                End If
            End If
            If ColValue = "" Then Continue For


            ColName = df.Mappings(MapIndx).TargetName.Trim
            ' Only target names that contain a space are bracketed. For example, First Name
            ' becomes [First Name].
            If ColName.Contains(" ") Then
                ColName = "[" & ColName & "]"
            End If

            ' The key column is found by comparing trimmed, lowercased names. Its value becomes
            ' the WHERE value.
            If df.Mappings(MapIndx).TargetName.ToLower.Trim = PrimaryKey.Trim.ToLower Then
                sqlWhere = ColValue
                ' A key that only fell back to NullSQL is not used as a WHERE value. A row with no
                ' real key therefore produces no UPDATE.
                If sqlWhere = df.Mappings(MapIndx).NullSQL Then
                    sqlWhere = ""
                End If
                ' The key is left out of UPDATE SET lists always, and out of INSERTs unless
                ' InsertPK is set.
                If Action <> SqlGenerateActionEnum.Insert OrElse Not InsertPK Then
                    Continue For
                End If
            End If

            If Action = SqlGenerateActionEnum.Insert Then
                sqlFlds &= Comma & ColName
                sqlVals &= Comma & ColValue
            ElseIf Action = SqlGenerateActionEnum.Update Then
                sqlVals &= Comma & ColName & " = " & ColValue
            End If
        Next

        df = Nothing

        If sqlVals = "" Then
            Return ""
        End If

        If Action = SqlGenerateActionEnum.Insert Then
            Return FormatStr("INSERT INTO {0} ({1}) VALUES ({2})", Tablename, sqlFlds, sqlVals)
        Else
            ' Without a key value there is nothing to target, so no UPDATE is written for this
            ' row.
            If sqlWhere = "" Then Return ""

            If Action = SqlGenerateActionEnum.Update Then
                ' For example, a Name mapping holding 'Ann', an Age mapping holding 30 and key ID
                ' = 7 give UPDATE Customers SET Name = 'Ann', Age = 30 WHERE ID = 7. PrimaryKey is
                ' placed as given, without the bracketing applied to SET names.
                Return FormatStr("UPDATE {0} SET {1} WHERE {2} = {3}", Tablename, sqlVals, PrimaryKey, sqlWhere)
            End If
        End If

        Return ""
    End Function

#End Region

#Region " Generate CSV "

    ''' <summary>
    ''' Writes every grid row to Filename, header row included, one line per row. StreamWriter
    ''' creates or overwrites the file, and errors go up to the caller after the writer is closed.
    ''' </summary>
    Public Sub GenerateCsv(ByVal Filename As String, ByVal ColumnSep As String, Optional ByVal RowStart As String = "", Optional ByVal RowEnd As String = "", Optional ByVal AddBlankRowAtEnd As Boolean = True)
        Dim sw As StreamWriter = Nothing
        Try
            sw = New StreamWriter(Filename)
            For RowIndx As Integer = 0 To grdData.Rows.Count - 1
                sw.WriteLine(GenerateCsv_Line(RowIndx, ColumnSep, RowStart, RowEnd))
            Next
            If AddBlankRowAtEnd Then
                sw.WriteLine("")
            End If
            sw.Flush()

        Catch ex As Exception
            Throw ex
        Finally
            If sw IsNot Nothing Then
                sw.Close()
            End If
            sw = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns the same lines as the file overload, plus an empty string at the end when
    ''' AddBlankRowAtEnd is set.
    ''' </summary>
    Public Function GenerateCsv(ByVal ColumnSep As String, Optional ByVal RowStart As String = "", Optional ByVal RowEnd As String = "", Optional ByVal AddBlankRowAtEnd As Boolean = True) As List(Of String)
        Dim lst As New List(Of String)

        For RowIndx As Integer = 0 To grdData.Rows.Count - 1
            lst.Add(GenerateCsv_Line(RowIndx, ColumnSep, RowStart, RowEnd))
        Next

        If AddBlankRowAtEnd Then
            lst.Add("")
        End If

        Return lst
    End Function

    ''' <summary>
    ''' Joins columns 1 onward, so the fixed column 0 is never exported.
    ''' </summary>
    Private Function GenerateCsv_Line(ByVal Row As Integer, ByVal ColumnSep As String, Optional ByVal RowStart As String = "", Optional ByVal RowEnd As String = "") As String
        Dim line As String = ""
        Dim val As String = ""

        For ColIndx As Integer = 1 To grdData.Cols.Count - 1
            val = ""
            ' Data rows use the raw UserData value, so a null cell comes out empty rather than as
            ' NullDisplayText. The header row uses its cell data, which holds the captions.
            If Row > 0 Then
                val = IsNull(grdData.GetUserData(Row, ColIndx), "").ToString.Trim
            Else
                val = grdData.GetData(Row, ColIndx).ToString.Trim
            End If

            If ColIndx > 1 Then line &= ColumnSep
            ' Separator characters are removed from values instead of being quoted. For example,
            ' with "," the value a,b becomes ab.
            line &= val.Replace(ColumnSep, "")
        Next

        ' RowStart and RowEnd wrap every line, the header included. For example, "(" and ")" turn
        ' 1,Ann into (1,Ann).
        line = RowStart & line & RowEnd

        Return line
    End Function

#End Region

#Region " SaveToExcel "

    ''' <summary>
    ''' Copies the grid into sht, including the fixed header row. Grid row r becomes sheet row r +
    ''' 1, and grid column c becomes sheet column c, so the fixed column 0 is left out. Column
    ''' widths are copied after all cells.
    ''' </summary>
    Public Sub SaveWorksheet(ByRef sht As Syncfusion.XlsIO.IWorksheet, Optional ByVal IgnoreStyles As Boolean = False)
        With Me.grdData
            sht.IsStringsPreserved = False

            ' Hidden rows get height 0 and rows with an explicit height keep it. Other rows keep
            ' the sheet's default.
            For RowIndx As Integer = 0 To .Rows.Count - 1
                'Set row height
                If Not .Rows(RowIndx).Visible Then
                    sht.SetRowHeightInPixels(RowIndx + 1, 0)
                ElseIf .Rows(RowIndx).Height > 0 Then
                    sht.SetRowHeightInPixels(RowIndx + 1, .Rows(RowIndx).Height)
                End If

                For ColIndx As Integer = 1 To .Cols.Count - 1
                    Dim xlCell As Syncfusion.XlsIO.IRange = sht.Range(RowIndx + 1, ColIndx)

                    ' Cells in the tree column are indented by their node's level; level 0 gets no
                    ' indent.
                    If .Tree.Column = ColIndx AndAlso .Rows(RowIndx).Node IsNot Nothing Then
                        If .Rows(RowIndx).Node.Level > 0 Then xlCell.IndentLevel = .Rows(RowIndx).Node.Level
                    End If

                    ' MigrantRange is pointed at this cell before its Text is set below.
                    sht.MigrantRange.ResetRowColumn(RowIndx + 1, ColIndx)

                    ' A checked box exports as a centred "x" and an unchecked one as a space.
                    ' These checks come before any data value.
                    If IsIn(.GetCellCheck(RowIndx, ColIndx), {CheckEnum.Checked, CheckEnum.TSChecked}) Then
                        sht.MigrantRange.Text = "x"
                        xlCell.CellStyle.HorizontalAlignment = Syncfusion.XlsIO.ExcelHAlign.HAlignCenter

                    ElseIf IsIn(.GetCellCheck(RowIndx, ColIndx), {CheckEnum.Unchecked, CheckEnum.TSUnchecked}) Then
                        sht.MigrantRange.Text = " "

                    ElseIf .GetData(RowIndx, ColIndx) IsNot Nothing AndAlso Not IsDBNull(.GetData(RowIndx, ColIndx)) Then
                        ' Columns whose type maps to DateTime are written as dates. Every other
                        ' value is written as its ToString text.
                        If ToSqlDbType(.Cols(ColIndx).DataType) = SqlDbType.DateTime Then
                            xlCell.DateTime = CType(.GetData(RowIndx, ColIndx), Date)
                        Else
                            sht.MigrantRange.Text = .GetData(RowIndx, ColIndx).ToString
                        End If
                    End If

                    ' With IgnoreStyles set, only the header row keeps its styling.
                    If Not IgnoreStyles OrElse RowIndx = 0 Then
                        xlCell.CellStyle.Font.RGBColor = .GetCellStyleDisplay(RowIndx, ColIndx).ForeColor
                        xlCell.CellStyle.Font.Bold = .GetCellStyleDisplay(RowIndx, ColIndx).Font.Bold
                        xlCell.WrapText = .GetCellStyleDisplay(RowIndx, ColIndx).WordWrap

                        Dim c1 As Color = .GetCellStyleDisplay(RowIndx, ColIndx).BackColor
                        If .GetCellStyle(RowIndx, ColIndx) IsNot Nothing Then
                            c1 = .GetCellStyle(RowIndx, ColIndx).BackColor
                        End If

                        ' Selection colours are swapped for the Normal style's colours so selected
                        ' cells do not export highlighted. Control becomes Silver and Beige
                        ' becomes LightYellow.
                        If c1 = SystemColors.Highlight OrElse .GetCellStyleDisplay(RowIndx, ColIndx).ForeColor = SystemColors.HighlightText Then
                            c1 = .Styles.Item(CellStyleEnum.Normal).BackColor
                            xlCell.CellStyle.Font.RGBColor = .Styles.Item(CellStyleEnum.Normal).ForeColor
                        ElseIf c1 = SystemColors.Control Then
                            c1 = Color.Silver
                        ElseIf c1 = Color.Beige Then
                            c1 = Color.LightYellow
                        End If
                        ' White, Window, and a colour whose Name is "0" leave the cell's fill
                        ' unset.
                        If Not IsIn(c1, {Color.White, SystemColors.Window}) AndAlso c1.Name <> "0" Then
                            xlCell.CellStyle.Color = c1
                        End If

                        ' ControlDark borders become DarkGray. Borders in the Control colour are
                        ' not drawn.
                        Dim cr As Color = .GetCellStyleDisplay(RowIndx, ColIndx).Border.Color
                        If cr = SystemColors.ControlDark Then
                            cr = Color.DarkGray
                        End If
                        If cr <> SystemColors.Control Then
                            xlCell.BorderAround(Syncfusion.XlsIO.ExcelLineStyle.Thin, cr)
                        End If
                    End If

                    ' Once per column, on the header row, the sheet column's alignment is taken
                    ' from the name of the grid column's TextAlign, such as LeftCenter or
                    ' RightTop. sht.Columns is indexed at ColIndx - 1, while Range uses the
                    ' one-based ColIndx.
                    If RowIndx = 0 Then
                        Dim Align As TextAlignEnum = .Cols(ColIndx).TextAlign
                        With sht.Columns(ColIndx - 1)
                            If Align.ToString.StartsWith("Left") Then
                                .HorizontalAlignment = Syncfusion.XlsIO.ExcelHAlign.HAlignLeft
                            ElseIf Align.ToString.StartsWith("Center") Then
                                .HorizontalAlignment = Syncfusion.XlsIO.ExcelHAlign.HAlignCenter
                            ElseIf Align.ToString.StartsWith("Right") Then
                                .HorizontalAlignment = Syncfusion.XlsIO.ExcelHAlign.HAlignRight
                            End If
                        End With
                    End If

                    xlCell = Nothing
                Next
            Next

            For ColIndx As Integer = 1 To .Cols.Count - 1
                If .Cols(ColIndx).Visible Then
                    ' Hidden columns get width 0 below.
                    If .Cols(ColIndx).Width < 0 Then
                        'Negative width indicates that we are autosizing this column at runtime - autosize the columns in Excel then
                        sht.AutofitColumn(ColIndx)
                    Else
                        sht.SetColumnWidthInPixels(ColIndx, .Cols(ColIndx).Width)
                    End If
                Else
                    sht.SetColumnWidthInPixels(ColIndx, 0)
                End If
            Next

        End With
    End Sub

    ''' <summary>
    ''' Saves the grid as a one-sheet workbook named after DataSheet.SheetName. It returns False if
    ''' the user cancels the file dialog or the save fails; a failure is also shown in an ErrorBox.
    ''' It returns True after a successful save.
    ''' </summary>
    Public Function SaveToExcel(Optional ByVal FN As String = "", Optional ByVal PromptToOpen As Boolean = False) As Boolean
        Dim xlEngine As Syncfusion.XlsIO.ExcelEngine = Nothing
        Dim xl As Syncfusion.XlsIO.IApplication = Nothing
        Dim wb As Syncfusion.XlsIO.IWorkbook
        Try
            'Get a save file name
            If FN = "" Then
                With New SaveFileDialog
                    .Title = "Export to Excel"
                    .Filter = "MS Excel 2007-13 Workbooks|*.xlsx|MS Excel 97-2003 Workbooks|*.xls"
                    ' A cancelled dialog returns before any engine is created, so the Finally
                    ' block has nothing to dispose.
                    If .ShowDialog = Windows.Forms.DialogResult.Cancel Then
                        Return False
                    End If

                    FN = .FileName
                End With
            End If

            xlEngine = New Syncfusion.XlsIO.ExcelEngine
            xl = xlEngine.Excel
            xl.CompressionLevel = Syncfusion.Compression.CompressionLevel.Normal
            xl.UseFastRecordParsing = True

            wb = xl.Workbooks.Create(New String() {DataSheet.SheetName})
            wb.Version = Syncfusion.XlsIO.ExcelVersion.Excel2010
            ' Files ending in .xls are saved in the 97-2003 format. Every other name gets the 2010
            ' format.
            If FN.ToLower.Trim.EndsWith(".xls") Then
                wb.Version = Syncfusion.XlsIO.ExcelVersion.Excel97to2003
            End If
            ' Only the header row is styled in this export, because IgnoreStyles is passed as
            ' True.
            SaveWorksheet(wb.Worksheets(0), True)

            wb.SaveAs(FN, Syncfusion.XlsIO.ExcelSaveType.SaveAsXLS)
            wb.Close(False)

            ' Process.Start opens the saved file with its associated program.
            If PromptToOpen AndAlso MsgBox("The workbook has been saved successfully." & vbCrLf & "Open it now?", vbQuestion + vbYesNo, "Grid Exported") = MsgBoxResult.Yes Then
                System.Diagnostics.Process.Start(FN)
            End If

            Return True

        Catch ex As Exception
            ErrorBox.Show(ex, "Error Exporting Workbook", Nothing)
            Return False

        Finally
            If xlEngine IsNot Nothing Then
                ' Turning off ThrowNotSavedOnDestroy lets the engine be disposed after an error
                ' even if a workbook is still open and unsaved.
                xlEngine.ThrowNotSavedOnDestroy = False
                xlEngine.Dispose()
            End If
            xl = Nothing
            xlEngine = Nothing
        End Try
    End Function

#End Region

#Region " ToDataTable "

    ''' <summary>
    ''' Builds a table named after SheetName. Its column names are the header row's display text,
    ''' and its column types are the grid columns' DataType, which is String for columns created by
    ''' this class.
    ''' </summary>
    Public Function ToDataTable() As DataTable
        Dim tbl As New DataTable(Me.DataSheet.SheetName)
        For ColIndx As Integer = 1 To grdData.Cols.Count - 1
            tbl.Columns.Add(grdData.GetDataDisplay(0, ColIndx), grdData.Cols(ColIndx).DataType)
        Next
        For RowIndx As Integer = 1 To grdData.Rows.Count - 1
            Dim Row As New List(Of Object)
            For ColIndx As Integer = 1 To grdData.Cols.Count - 1
                ' Values come from cell data, which is the display text. A cell whose UserData is
                ' DBNull, or whose data is Nothing, becomes DBNull, so NullDisplayText is never
                ' copied as text.
                If Not IsDBNull(grdData.GetUserData(RowIndx, ColIndx)) AndAlso grdData.GetData(RowIndx, ColIndx) IsNot Nothing Then
                    Row.Add(grdData.GetData(RowIndx, ColIndx))
                Else
                    Row.Add(DBNull.Value)
                End If
            Next
            tbl.Rows.Add(Row.ToArray)
        Next

        Return tbl
    End Function

#End Region


    ''' <summary>
    ''' Writes the ToDataTable result with DataTable.WriteXml.
    ''' </summary>
    Public Sub SaveXML(ByVal Filename As String)
        ToDataTable.WriteXml(Filename)
    End Sub

    ''' <summary>
    ''' The order matters: FindReplace treats any value above No as a replace, and values below
    ''' Replace_All as stopping at the first match.
    ''' </summary>
    Public Enum DoReplaceEnum As Byte
        No
        Replace_One
        Replace_All
    End Enum

    ''' <summary>
    ''' Matches trimmed display text, ignoring case. It returns the last cell found, or Nothing when
    ''' nothing matches, the grid has no data rows, the column is missing, or a replace has no
    ''' search text (that changes no cell).
    ''' </summary>
    Public Function FindReplace(ByVal SearchText As String, ByVal ColumnName As String, Optional ByVal DoReplace As DoReplaceEnum = DoReplaceEnum.No, Optional ByVal ReplaceText As String = "", Optional ByVal FromBeginning As Boolean = False) As RowColEventArgs
        ' An empty ColumnName searches all data columns. A name that is not in the grid shows a
        ' message and returns Nothing.
        If ColumnName <> "" AndAlso Not grdData.Cols.Contains(ColumnName) Then
            MsgBox("Column name not found in grid", vbExclamation, "Invalid Column")
            Return Nothing
        End If

        Dim rwCurr As Integer = -1
        Dim colCurr As Integer = -1

        ' The search arguments are stored before the early returns, so FindInfo keeps them even
        ' when nothing is searched.
        FindInfo.SearchText = SearchText
        FindInfo.ColumnName = ColumnName
        FindInfo.ReplaceWith = ReplaceText

        If grdData.Rows.Count = 1 OrElse (DoReplace > 0 AndAlso SearchText = "") Then
            Return Nothing
        End If

        Dim frc As RowColEventArgs = Nothing

        ' Replace_All always covers the whole grid from the top. Otherwise the search starts from
        ' the current cell.
        If FromBeginning OrElse DoReplace = DoReplaceEnum.Replace_All Then
            rwCurr = 0
            colCurr = 0
        Else
            rwCurr = grdData.Row
            ' When searching all columns, the current row is searched again, starting after the
            ' current column; later rows start at column 1. For example, from cell (5,2) the
            ' search goes on at (5,3). With a named column, the search starts one row below the
            ' current row.
            If ColumnName = "" Then rwCurr -= 1
            colCurr = grdData.Col
        End If

        For rw As Integer = rwCurr + 1 To grdData.Rows.Count - 1
            If ColumnName <> "" Then
                ' The match is a substring test on trimmed, lowercased display text. Replace with
                ' CompareMethod.Text also ignores case, and the new text goes into both data and
                ' UserData.
                If grdData.GetDataDisplay(rw, ColumnName).ToString.Trim.ToLower.Contains(SearchText.ToLower) Then
                    frc = New C1.Win.C1FlexGrid.RowColEventArgs(rw, grdData.Cols.IndexOf(ColumnName))
                    If DoReplace > 0 Then
                        grdData.SetData(frc.Row, frc.Col, Replace(grdData.GetDataDisplay(frc.Row, frc.Col), SearchText, ReplaceText, Compare:=CompareMethod.Text))
                        grdData.SetUserData(frc.Row, frc.Col, grdData.GetData(frc.Row, frc.Col))
                    End If
                End If
            Else
                For col As Integer = colCurr + 1 To grdData.Cols.Count - 1
                    If grdData.GetDataDisplay(rw, col).ToString.Trim.ToLower.Contains(SearchText.ToLower) Then
                        frc = New C1.Win.C1FlexGrid.RowColEventArgs(rw, col)
                        If DoReplace > 0 Then
                            grdData.SetData(frc.Row, frc.Col, Replace(grdData.GetDataDisplay(frc.Row, frc.Col), SearchText, ReplaceText, Compare:=CompareMethod.Text))
                            grdData.SetUserData(frc.Row, frc.Col, grdData.GetData(frc.Row, frc.Col))
                        End If
                        ' Replace_All goes on to every later column; the other modes stop at the
                        ' first hit in the row.
                        If DoReplace < DoReplaceEnum.Replace_All Then
                            Exit For
                        End If
                    End If
                Next
                ' Rows after the first one searched start again from column 1.
                colCurr = 0
            End If

            ' Stops at the first hit unless replacing all. With Replace_All the loop visits every
            ' row, and frc ends as the last cell changed.
            If frc IsNot Nothing AndAlso DoReplace < DoReplaceEnum.Replace_All Then
                Exit For
            End If
        Next

        ' When nothing turns up after a start other than the top, the search runs once more from
        ' the top. The recursive call starts at row 0, so it cannot recurse again.
        If frc Is Nothing AndAlso (rwCurr > 0 OrElse colCurr > 0) AndAlso DoReplace < DoReplaceEnum.Replace_All Then
            frc = FindReplace(SearchText, ColumnName, DoReplace, ReplaceText, True)
        End If

        Return frc
    End Function

End Class
