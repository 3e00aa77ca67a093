' Stand-in for the ComponentOne True DBGrid library (C1.Win.C1TrueDBGrid): the grid control, shown through a
' DataGridView. The designers' saved layouts (PropBag) are lost, so columns come from the bound fields.
Imports System.ComponentModel

Namespace C1.Win.C1TrueDBGrid

    Public Class C1TrueDBGrid
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly view As GridView
        Private ReadOnly captionBar As New Label
        Private ReadOnly footerBar As New Panel
        Private ReadOnly source As New BindingSource
        Private ReadOnly rowStyles As New Dictionary(Of Integer, Style)
        Private ReadOnly split As GridSplit
        Private boundSource As Object

        Public Event FormatText As EventHandler(Of FormatTextEventArgs)
        Public Event FetchRowStyle As EventHandler(Of FetchRowStyleEventArgs)
        Public Event FetchCellStyle As EventHandler(Of FetchCellStyleEventArgs)
        Public Event RowColChange As EventHandler(Of RowColChangeEventArgs)
        ''' <summary>
        ''' Never raised in this stub; the library raises it when the button of a column's cell is
        ''' clicked.
        ''' </summary>
        Public Event ButtonClick As EventHandler(Of ColEventArgs)

        Public Sub New()
            view = New GridView(Me)
            Columns = New C1DataColumnCollection(Me, view)
            split = New GridSplit(Me, view)
            SelectedRows = New SelectedRowCollection(view)
            view.Dock = DockStyle.Fill
            view.AutoGenerateColumns = False
            view.AllowUserToAddRows = False
            view.AllowUserToDeleteRows = False
            view.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            view.DataSource = source
            captionBar.Dock = DockStyle.Top
            captionBar.TextAlign = ContentAlignment.MiddleCenter
            captionBar.Visible = False
            footerBar.Dock = DockStyle.Bottom
            footerBar.Height = view.ColumnHeadersHeight
            footerBar.Visible = False
            AddHandler footerBar.Paint, AddressOf PaintFooters
            AddHandler view.Scroll, Sub(s, e) footerBar.Invalidate()
            AddHandler view.ColumnWidthChanged, Sub(s, e) footerBar.Invalidate()
            Controls.Add(view)
            Controls.Add(footerBar)
            Controls.Add(captionBar)
            AddHandler source.PositionChanged, Sub(s, e) RaiseEvent RowColChange(Me, New RowColChangeEventArgs())
        End Sub

        Public ReadOnly Property Columns As C1DataColumnCollection
        Public ReadOnly Property SelectedRows As SelectedRowCollection
        Public ReadOnly Property SelectedCols As List(Of C1DataColumn) = New List(Of C1DataColumn)
        ''' <summary>
        ''' Nothing here reads this list, so adding columns to it groups no rows; the library groups
        ''' the rows by these columns when DataView is GroupBy.
        ''' </summary>
        Public ReadOnly Property GroupedColumns As List(Of C1DataColumn) = New List(Of C1DataColumn)
        Public ReadOnly Property Images As List(Of Image) = New List(Of Image)
        Public ReadOnly Property PreviewInfo As PreviewInfo = New PreviewInfo
        Public ReadOnly Property PrintInfo As PrintInfo = New PrintInfo
        Public ReadOnly Property EvenRowStyle As Style = New Style With {.BackColor = Color.LightCyan, .BackColor2 = Color.White}

        ' Kept as the designers set them; the DataGridView has no counterpart for these.
        Public Property PropBag As String
        Public Property AllowArrows As Boolean = True
        Public Property AllowColSelect As Boolean = True
        Public Property AllowDrag As Boolean
        Public Property AllowFilter As Boolean = True
        Public Property AllowRowSelect As Boolean = True
        Public Property AllowUpdateOnBlur As Boolean = True
        Public Property DataView As DataViewEnum
        Public Property EmptyRows As Boolean
        Public Property ExtendRightColumn As Boolean
        Public Property GroupByAreaVisible As Boolean = True
        Public Property LinesPerRow As Integer = 1
        Public Property MarqueeStyle As MarqueeEnum = MarqueeEnum.DottedCellBorder
        Public Property VisualStyle As VisualStyle

        ' Rows are striped with EvenRowStyle and FetchRowStyle is raised for each row while the grid paints.
        Public Property AlternatingRows As Boolean
        Public Property FetchRowStyles As Boolean

        Public Property AllowUpdate As Boolean
            Get
                Return Not view.ReadOnly
            End Get
            Set(value As Boolean)
                view.ReadOnly = Not value
            End Set
        End Property

        Public Property AllowAddNew As Boolean
            Get
                Return view.AllowUserToAddRows
            End Get
            Set(value As Boolean)
                view.AllowUserToAddRows = value
            End Set
        End Property

        Public Property AllowDelete As Boolean
            Get
                Return view.AllowUserToDeleteRows
            End Get
            Set(value As Boolean)
                view.AllowUserToDeleteRows = value
            End Set
        End Property

        Public Property AllowColMove As Boolean
            Get
                Return view.AllowUserToOrderColumns
            End Get
            Set(value As Boolean)
                view.AllowUserToOrderColumns = value
            End Set
        End Property

        Private sortable As Boolean = True
        Public Property AllowSort As Boolean
            Get
                Return sortable
            End Get
            Set(value As Boolean)
                sortable = value
                For Each c As DataGridViewColumn In view.Columns
                    c.SortMode = If(value, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)
                Next
            End Set
        End Property

        Public Property AllowRowSizing As RowSizingEnum
            Get
                Return If(view.AllowUserToResizeRows, RowSizingEnum.AllRows, RowSizingEnum.None)
            End Get
            Set(value As RowSizingEnum)
                view.AllowUserToResizeRows = value <> RowSizingEnum.None
            End Set
        End Property

        Public Property ColumnHeaders As Boolean
            Get
                Return view.ColumnHeadersVisible
            End Get
            Set(value As Boolean)
                view.ColumnHeadersVisible = value
            End Set
        End Property

        Public Property RecordSelectors As Boolean
            Get
                Return view.RowHeadersVisible
            End Get
            Set(value As Boolean)
                view.RowHeadersVisible = value
            End Set
        End Property

        Public Property RecordSelectorWidth As Integer
            Get
                Return view.RowHeadersWidth
            End Get
            Set(value As Integer)
                view.RowHeadersWidth = Math.Max(4, value)
            End Set
        End Property

        Public Property RowHeight As Integer
            Get
                Return view.RowTemplate.Height
            End Get
            Set(value As Integer)
                view.RowTemplate.Height = Math.Max(1, value)
            End Set
        End Property

        Public Property MultiSelect As MultiSelectEnum
            Get
                Return If(view.MultiSelect, MultiSelectEnum.Simple, MultiSelectEnum.None)
            End Get
            Set(value As MultiSelectEnum)
                view.MultiSelect = value <> MultiSelectEnum.None
            End Set
        End Property

        ' A strip under the rows shows each column's FooterText.
        Public Property ColumnFooters As Boolean
            Get
                Return footerBar.Visible
            End Get
            Set(value As Boolean)
                footerBar.Visible = value
            End Set
        End Property

        Friend Sub RefreshFooters()
            footerBar.Invalidate()
        End Sub

        Private Sub PaintFooters(sender As Object, e As PaintEventArgs)
            For Each col As C1DataColumn In Columns
                If col.View.DataGridView Is Nothing OrElse Not col.View.Visible OrElse String.IsNullOrEmpty(col.FooterText) Then Continue For
                Dim r As Rectangle = view.GetColumnDisplayRectangle(col.View.Index, False)
                If r.Width = 0 Then Continue For
                TextRenderer.DrawText(e.Graphics, col.FooterText, Font, New Rectangle(r.X, 0, r.Width, footerBar.Height), ForeColor,
                                      TextFormatFlags.Right Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
            Next
        End Sub

        Public Property Caption As String
            Get
                Return captionBar.Text
            End Get
            Set(value As String)
                captionBar.Text = value
                captionBar.Visible = Not String.IsNullOrEmpty(value)
            End Set
        End Property

        Public Property CaptionHeight As Integer
            Get
                Return captionBar.Height
            End Get
            Set(value As Integer)
                captionBar.Height = value
            End Set
        End Property

        ''' <summary>The object last bound (DataTable, DataView, list...), as the callers index it late-bound.</summary>
        Public Property DataSource As Object
            Get
                Return boundSource
            End Get
            Set(value As Object)
                SetDataBinding(value, "", True)
            End Set
        End Property

        ''' <summary>Binds the grid. Without holdFields one column is made per field. With it the columns stay, and
        ''' those without a DataField take the field in their position, unless no column fits the new fields
        ''' (the designers' layouts are lost, so the columns held are those of an earlier source).</summary>
        Public Sub SetDataBinding(dataSource As Object, dataMember As String, Optional holdFields As Boolean = False)
            rowStyles.Clear()
            boundSource = dataSource
            source.DataMember = ""
            source.DataSource = dataSource
            If Not String.IsNullOrEmpty(dataMember) Then source.DataMember = dataMember
            Dim fields As PropertyDescriptorCollection = If(dataSource Is Nothing, PropertyDescriptorCollection.Empty, source.GetItemProperties(Nothing))
            Dim held As Boolean = False
            For Each c As C1DataColumn In Columns
                held = held OrElse c.DataField = "" OrElse fields.Find(c.DataField, True) IsNot Nothing
            Next
            If Not holdFields OrElse Columns.Count = 0 OrElse (fields.Count > 0 AndAlso Not held) Then
                Columns.Clear()
                For Each field As PropertyDescriptor In fields
                    Columns.Add(field.Name)
                Next
            Else
                For i As Integer = 0 To Math.Min(Columns.Count, fields.Count) - 1
                    If Columns(i).DataField = "" Then Columns(i).DataField = fields(i).Name
                Next
            End If
            view.Invalidate()
        End Sub

        Public Sub Rebind(holdFields As Boolean)
            SetDataBinding(boundSource, source.DataMember, holdFields)
        End Sub

        Public Sub UpdateData()
            view.EndEdit()
            source.EndEdit()
        End Sub

        ''' <summary>The current row (its position in the bound list).</summary>
        Public Property Row As Integer
            Get
                Return source.Position
            End Get
            Set(value As Integer)
                source.Position = value
            End Set
        End Property

        Public Property Bookmark As Integer
            Get
                Return Row
            End Get
            Set(value As Integer)
                Row = value
            End Set
        End Property

        Public ReadOnly Property RowCount As Integer
            Get
                Return source.Count
            End Get
        End Property

        ''' <summary>The bound item of a row: a DataRowView for tables and views.</summary>
        Default Public ReadOnly Property Item(row As Integer) As Object
            Get
                Return source(row)
            End Get
        End Property

        ' Rows are shown in list order and groups are never collapsed, so a display row is its own bookmark.
        Public Function RowBookmark(row As Integer) As Integer
            Return row
        End Function

        ''' <summary>
        ''' Does nothing in this stub; the library expands a collapsed group row in its GroupBy
        ''' view.
        ''' </summary>
        Public Sub ExpandGroupRow(row As Integer)
        End Sub

        ''' <summary>The row under a point y pixels from the top of the grid, or -1.</summary>
        Public Function RowContaining(y As Integer) As Integer
            Dim hit As DataGridView.HitTestInfo = view.HitTest(1, y - view.Top)
            Return If(hit.Type = DataGridViewHitTestType.Cell OrElse hit.Type = DataGridViewHitTestType.RowHeader, hit.RowIndex, -1)
        End Function

        Public ReadOnly Property Splits(index As Integer) As GridSplit
            Get
                ' Only split 0 exists in this stub; the library's grid can be divided into several
                ' splits, each with its own columns and scrolling.
                If index <> 0 Then Throw New ArgumentOutOfRangeException(NameOf(index))
                Return split
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Friend Function IsSortable() As Boolean
            Return sortable
        End Function

        Friend Function FieldValue(col As C1DataColumn, row As Integer) As Object
            If row < 0 OrElse row >= source.Count OrElse String.IsNullOrEmpty(col.DataField) Then Return Nothing
            Dim field As PropertyDescriptor = source.GetItemProperties(Nothing).Find(col.DataField, True)
            Return If(field Is Nothing, Nothing, field.GetValue(source(row)))
        End Function

        ''' <summary>A cell's text: its value under the column's NumberFormat, then through FormatText. With the
        ''' designers' layouts lost, FormatText is raised for "FormatText Event" columns and for number and date
        ''' cells of columns without a format.</summary>
        Friend Function CellText(col As C1DataColumn, row As Integer) As String
            Dim value As Object = FieldValue(col, row)
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            Dim byEvent As Boolean = String.Equals(col.NumberFormat, "FormatText Event", StringComparison.OrdinalIgnoreCase)
            Dim text As String
            If Not byEvent AndAlso Not String.IsNullOrEmpty(col.NumberFormat) AndAlso TypeOf value Is IFormattable Then
                text = Format(value, col.NumberFormat)
            Else
                text = value.ToString()
            End If
            Dim numberOrDate As Boolean = TypeOf value Is Date OrElse (IsNumeric(value) AndAlso Not TypeOf value Is String AndAlso Not TypeOf value Is Boolean)
            If byEvent OrElse (String.IsNullOrEmpty(col.NumberFormat) AndAlso numberOrDate) Then
                Dim e As New FormatTextEventArgs(Columns.IndexOf(col), col, row, text)
                RaiseEvent FormatText(Me, e)
                text = e.Value
            End If
            Return text
        End Function

        Private Function RowStyle(row As Integer) As Style
            Dim s As Style = Nothing
            If rowStyles.TryGetValue(row, s) Then Return s
            s = New Style
            If AlternatingRows AndAlso row Mod 2 = 1 Then s.BackColor = EvenRowStyle.BackColor
            If FetchRowStyles Then RaiseEvent FetchRowStyle(Me, New FetchRowStyleEventArgs(row, s))
            rowStyles(row) = s
            Return s
        End Function

        ''' <summary>Styles and texts one cell as the grid paints it: row style, FetchCellStyle, alignment, text.</summary>
        Private Sub FormatCell(e As DataGridViewCellFormattingEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse e.RowIndex >= source.Count Then Return
            Dim col As C1DataColumn = Columns(e.ColumnIndex)
            Dim cellStyle As Style = RowStyle(e.RowIndex).Clone()
            ' Raised for every cell in this stub; the library raises FetchCellStyle only for
            ' display columns whose FetchStyle is set.
            RaiseEvent FetchCellStyle(Me, New FetchCellStyleEventArgs(e.RowIndex, col.Display, cellStyle))
            If Not cellStyle.BackColor.IsEmpty Then e.CellStyle.BackColor = cellStyle.BackColor
            If Not cellStyle.ForeColor.IsEmpty Then e.CellStyle.ForeColor = cellStyle.ForeColor
            Select Case col.Display.Style.HorizontalAlignment
                Case AlignHorzEnum.Near : e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                Case AlignHorzEnum.Center : e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case AlignHorzEnum.Far : e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End Select
            e.Value = CellText(col, e.RowIndex)
            e.FormattingApplied = True
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            view.Focus()
        End Sub

        ''' <summary>The DataGridView inside: hands its clicks on as the grid's own (in the grid's coordinates)
        ''' and asks the grid for each cell's style and text.</summary>
        Private Class GridView
            Inherits DataGridView

            Private ReadOnly owner As C1TrueDBGrid

            Public Sub New(owner As C1TrueDBGrid)
                Me.owner = owner
            End Sub

            Private Function ToOwner(e As MouseEventArgs) As MouseEventArgs
                Return New MouseEventArgs(e.Button, e.Clicks, e.X + Left, e.Y + Top, e.Delta)
            End Function

            Protected Overrides Sub OnPaint(e As PaintEventArgs)
                owner.rowStyles.Clear()
                MyBase.OnPaint(e)
            End Sub

            Protected Overrides Sub OnCellFormatting(e As DataGridViewCellFormattingEventArgs)
                MyBase.OnCellFormatting(e)
                Try
                    owner.FormatCell(e)
                Catch ex As Exception
                    ' A failing handler leaves the cell as it is rather than breaking the paint.
                End Try
            End Sub

            Protected Overrides Sub OnDataError(displayErrorDialogIfNoHandler As Boolean, e As DataGridViewDataErrorEventArgs)
                MyBase.OnDataError(False, e)
            End Sub

            Protected Overrides Sub OnColumnAdded(e As DataGridViewColumnEventArgs)
                MyBase.OnColumnAdded(e)
                e.Column.SortMode = If(owner.IsSortable(), DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)
            End Sub

            Protected Overrides Sub OnClick(e As EventArgs)
                MyBase.OnClick(e)
                owner.OnClick(e)
            End Sub

            Protected Overrides Sub OnDoubleClick(e As EventArgs)
                MyBase.OnDoubleClick(e)
                owner.OnDoubleClick(e)
            End Sub

            Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
                MyBase.OnMouseDown(e)
                owner.OnMouseDown(ToOwner(e))
            End Sub

            Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
                MyBase.OnMouseClick(e)
                owner.OnMouseClick(ToOwner(e))
            End Sub
        End Class

    End Class

End Namespace
