Imports System.ComponentModel
Imports BrareNex.Libraries

Namespace BrareNex.SharedControls

    ''' <summary>
    ''' Shows and edits a dbConnection: the source type, the connection string or file, and the
    ''' SQL select, worksheet or table. The "..." button opens the dbConnectionBuilder.
    ''' </summary>
    Public Class dbConnectionControl
        Inherits UserControl

        Private Const RowHeight As Integer = 26

        Private ReadOnly lblType As New Label With {.Text = "Source Type", .AutoSize = False}
        Private ReadOnly cboType As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        Private ReadOnly lblConnection As New Label With {.AutoSize = False}
        Private ReadOnly txtConnection As New TextBox
        Private WithEvents btnBuild As New Button With {.Text = "...", .TabStop = False}
        Private ReadOnly lblSelect As New Label With {.AutoSize = False}
        Private ReadOnly txtSelect As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical, .AcceptsReturn = True}

        Private mControlLeft As Integer = 114
        ' Whether a connection was given; with none given and nothing typed, Connection is Nothing.
        Private mAssigned As Boolean = False

        Public Sub New()
            MyBase.New()
            cboType.Items.AddRange(New Object() {"Database (SQL through ODBC)", "Excel Workbook", "XML DataSet File"})
            cboType.SelectedIndex = 0
            Controls.AddRange(New Control() {lblType, cboType, lblConnection, txtConnection, btnBuild, lblSelect, txtSelect})
            txtConnection.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            btnBuild.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            txtSelect.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            AddHandler cboType.SelectedIndexChanged, AddressOf cboType_SelectedIndexChanged
            Size = New Size(440, 78)
            ShowCaptions(DataSourceType, lblConnection, lblSelect)
            LayoutFields()
        End Sub

        ''' <summary>The width of the caption column; the fields start there.</summary>
        <DefaultValue(114)> _
        Public Property ControlLeft As Integer
            Get
                Return mControlLeft
            End Get
            Set(ByVal value As Integer)
                mControlLeft = value
                LayoutFields()
            End Set
        End Property

        ''' <summary>Places the fields for the current size; anchors keep them placed on resizing.</summary>
        Private Sub LayoutFields()
            Dim w As Integer = Math.Max(ClientSize.Width - mControlLeft, 60)
            lblType.SetBounds(0, 3, mControlLeft - 4, 20)
            cboType.SetBounds(mControlLeft, 0, Math.Min(220, w), 21)
            lblConnection.SetBounds(0, RowHeight + 3, mControlLeft - 4, 20)
            txtConnection.SetBounds(mControlLeft, RowHeight, w - 28, 20)
            btnBuild.SetBounds(ClientSize.Width - 24, RowHeight - 1, 24, 22)
            lblSelect.SetBounds(0, 2 * RowHeight + 3, mControlLeft - 4, 20)
            txtSelect.SetBounds(mControlLeft, 2 * RowHeight, w, Math.Max(ClientSize.Height - 2 * RowHeight, 20))
        End Sub

        ''' <summary>Sets the two captions that suit the source type; the builder shows the same ones.</summary>
        Friend Shared Sub ShowCaptions(ByVal SourceType As DataSourceTypeEnum, ByVal lblConnection As Label, ByVal lblSelect As Label)
            Select Case SourceType
                Case DataSourceTypeEnum.MSExcel
                    lblConnection.Text = "Workbook"
                    lblSelect.Text = "Worksheet"
                Case DataSourceTypeEnum.DataTable
                    lblConnection.Text = "XML File"
                    lblSelect.Text = "Table"
                Case Else
                    lblConnection.Text = "Connection String"
                    lblSelect.Text = "SQL Select"
            End Select
        End Sub

        Private Sub cboType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            ShowCaptions(DataSourceType, lblConnection, lblSelect)
        End Sub

        ''' <summary>
        ''' The connection shown. Get gives a new dbConnection from the fields, or Nothing when no
        ''' connection was set and nothing has been typed. Set accepts Nothing (blank fields).
        ''' </summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property Connection As dbConnection
            Get
                If Not mAssigned AndAlso txtConnection.Text.Trim = "" AndAlso txtSelect.Text.Trim = "" Then Return Nothing
                Return New dbConnection(DataSourceType, txtConnection.Text.Trim) With {.SqlSelect = txtSelect.Text}
            End Get
            Set(ByVal value As dbConnection)
                mAssigned = (value IsNot Nothing)
                If value Is Nothing Then value = New dbConnection(DataSourceTypeEnum.Sql, "")
                DataSourceType = value.DataSourceType
                txtConnection.Text = value.ConnectionString
                txtSelect.Text = value.SqlSelect
            End Set
        End Property

        <DefaultValue("")> _
        Public Property ConnectionString As String
            Get
                Return txtConnection.Text
            End Get
            Set(ByVal value As String)
                txtConnection.Text = value
            End Set
        End Property

        <DefaultValue(GetType(DataSourceTypeEnum), "Sql")> _
        Public Property DataSourceType As DataSourceTypeEnum
            Get
                Return CType(Math.Max(cboType.SelectedIndex, 0), DataSourceTypeEnum)
            End Get
            Set(ByVal value As DataSourceTypeEnum)
                cboType.SelectedIndex = value
            End Set
        End Property

        ''' <summary>The SQL select, worksheet name or table name (the connection's SqlSelect).</summary>
        <DefaultValue("")> _
        Public Property RecordSource As String
            Get
                Return txtSelect.Text
            End Get
            Set(ByVal value As String)
                txtSelect.Text = value
            End Set
        End Property

        Private Sub btnBuild_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBuild.Click
            Dim cn As dbConnection = dbConnectionBuilder.Show_Build(Connection, dbConnection.ObjectiveEnum.DataFetch, False, FindForm(), False, True)
            If cn IsNot Nothing Then Connection = cn
        End Sub

    End Class

End Namespace
