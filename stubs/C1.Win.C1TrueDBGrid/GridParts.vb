' Stand-in for the ComponentOne True DBGrid library (C1.Win.C1TrueDBGrid): columns, display columns, the split,
' selections and styles of the grid, each kept on the DataGridView column or row it stands for.

Namespace C1.Win.C1TrueDBGrid

    ''' <summary>A data column: caption and field of one DataGridView column, plus its text per row.</summary>
    Public Class C1DataColumn
        Private ReadOnly grid As C1TrueDBGrid
        Friend ReadOnly View As New DataGridViewTextBoxColumn
        Friend ReadOnly Display As C1DisplayColumn

        Friend Sub New(grid As C1TrueDBGrid, field As String)
            Me.grid = grid
            View.DataPropertyName = field
            View.HeaderText = field
            Display = New C1DisplayColumn(Me)
        End Sub

        Public Property Caption As String
            Get
                Return View.HeaderText
            End Get
            Set(value As String)
                View.HeaderText = value
            End Set
        End Property

        Public Property DataField As String
            Get
                Return View.DataPropertyName
            End Get
            Set(value As String)
                View.DataPropertyName = value
            End Set
        End Property

        Public ReadOnly Property Name As String
            Get
                Return Caption
            End Get
        End Property

        Public Property NumberFormat As String = ""
        Private footer As String = ""
        Public Property FooterText As String
            Get
                Return footer
            End Get
            Set(value As String)
                footer = value
                grid.RefreshFooters()
            End Set
        End Property
        ''' <summary>
        ''' Nothing in this stub reads these items, so cell text never shows a DisplayValue; the
        ''' library can translate cell values through them.
        ''' </summary>
        Public ReadOnly Property ValueItems As ValueItems = New ValueItems

        ''' <summary>The formatted text of the current row.</summary>
        Public ReadOnly Property Text As String
            Get
                Return grid.CellText(Me, grid.Row)
            End Get
        End Property

        Public Function CellText(row As Integer) As String
            Return grid.CellText(Me, row)
        End Function

        ''' <summary>The unformatted field value of the current row.</summary>
        Public ReadOnly Property Value As Object
            Get
                Return grid.FieldValue(Me, grid.Row)
            End Get
        End Property
    End Class

    Public Class C1DataColumnCollection
        Implements IEnumerable

        Private ReadOnly grid As C1TrueDBGrid
        Private ReadOnly view As DataGridView
        Private ReadOnly list As New List(Of C1DataColumn)

        Friend Sub New(grid As C1TrueDBGrid, view As DataGridView)
            Me.grid = grid
            Me.view = view
        End Sub

        ''' <summary>A column by position. Positions past the end add empty columns: the layouts the designers
        ''' kept for these grids are lost, and callers name columns before binding.</summary>
        Default Public ReadOnly Property Item(index As Integer) As C1DataColumn
            Get
                While index >= list.Count
                    Add("")
                End While
                Return list(index)
            End Get
        End Property

        ''' <summary>A column by caption or field name.</summary>
        Default Public ReadOnly Property Item(name As String) As C1DataColumn
            Get
                For Each c As C1DataColumn In list
                    If String.Equals(c.Caption, name, StringComparison.OrdinalIgnoreCase) OrElse
                       String.Equals(c.DataField, name, StringComparison.OrdinalIgnoreCase) Then Return c
                Next
                Throw New ArgumentException("No column named " & name)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Friend Function IndexOf(col As C1DataColumn) As Integer
            Return list.IndexOf(col)
        End Function

        Friend Sub Add(field As String)
            Dim col As New C1DataColumn(grid, field)
            list.Add(col)
            view.Columns.Add(col.View)
        End Sub

        Friend Sub Clear()
            list.Clear()
            view.Columns.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    ''' <summary>How a column shows: width, visibility and alignment of its DataGridView column.</summary>
    Public Class C1DisplayColumn
        Private ReadOnly column As C1DataColumn

        Friend Sub New(column As C1DataColumn)
            Me.column = column
        End Sub

        Public ReadOnly Property DataColumn As C1DataColumn
            Get
                Return column
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return column.Caption
            End Get
        End Property

        ''' <summary>
        ''' The grid's FormatCell applies only HorizontalAlignment from this style; its colours are
        ''' not painted, unlike the library's.
        ''' </summary>
        Public ReadOnly Property Style As Style = New Style

        Public Property Width As Integer
            Get
                Return column.View.Width
            End Get
            Set(value As Integer)
                column.View.Width = Math.Max(column.View.MinimumWidth, value)
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return column.View.Visible
            End Get
            Set(value As Boolean)
                column.View.Visible = value
            End Set
        End Property

        Public Sub AutoSize()
            If column.View.DataGridView IsNot Nothing Then
                column.View.DataGridView.AutoResizeColumn(column.View.Index, DataGridViewAutoSizeColumnMode.AllCells)
            End If
        End Sub
    End Class

    Public Class C1DisplayColumnCollection
        Private ReadOnly columns As C1DataColumnCollection

        Friend Sub New(columns As C1DataColumnCollection)
            Me.columns = columns
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As C1DisplayColumn
            Get
                Return columns(index).Display
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As C1DisplayColumn
            Get
                Return columns(name).Display
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return columns.Count
            End Get
        End Property
    End Class

    ''' <summary>The grid's one split (the whole grid). Not named "Split": callers use VB's Split function.</summary>
    Public Class GridSplit
        Private ReadOnly view As DataGridView

        Friend Sub New(grid As C1TrueDBGrid, view As DataGridView)
            Me.view = view
            DisplayColumns = New C1DisplayColumnCollection(grid.Columns)
            Rows = New ViewRowCollection(grid)
        End Sub

        Public ReadOnly Property DisplayColumns As C1DisplayColumnCollection
        Public ReadOnly Property Rows As ViewRowCollection

        Public ReadOnly Property ColumnCaptionHeight As Integer
            Get
                Return If(view.ColumnHeadersVisible, view.ColumnHeadersHeight, 0)
            End Get
        End Property

        Public ReadOnly Property RecordSelectorWidth As Integer
            Get
                Return If(view.RowHeadersVisible, view.RowHeadersWidth, 0)
            End Get
        End Property
    End Class

    Public Class ViewRowCollection
        Private ReadOnly grid As C1TrueDBGrid

        Friend Sub New(grid As C1TrueDBGrid)
            Me.grid = grid
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As ViewRow
            Get
                If index < 0 OrElse index >= grid.RowCount Then Throw New ArgumentOutOfRangeException(NameOf(index))
                Return New ViewRow()
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return grid.RowCount
            End Get
        End Property
    End Class

    ''' <summary>A shown row; with groups never collapsed every shown row is a data row.</summary>
    Public Class ViewRow
        Public ReadOnly Property RowType As RowTypeEnum = RowTypeEnum.DataRow
    End Class

    ''' <summary>The selected rows, by position, as the DataGridView holds them.</summary>
    Public Class SelectedRowCollection
        Implements IEnumerable

        Private ReadOnly view As DataGridView

        Friend Sub New(view As DataGridView)
            Me.view = view
        End Sub

        Private Function Positions() As List(Of Integer)
            Dim rows As New List(Of Integer)
            For Each r As DataGridViewRow In view.SelectedRows
                If Not r.IsNewRow Then rows.Add(r.Index)
            Next
            rows.Sort()
            Return rows
        End Function

        Default Public ReadOnly Property Item(index As Integer) As Integer
            Get
                Return Positions()(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Positions().Count
            End Get
        End Property

        Public Sub Add(row As Integer)
            view.Rows(row).Selected = True
        End Sub

        Public Sub Clear()
            view.ClearSelection()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Positions().GetEnumerator()
        End Function
    End Class

    ''' <summary>Colours and alignment; an empty colour leaves the grid's own.</summary>
    Public Class Style
        Public Property BackColor As Color
        ''' <summary>
        ''' BackColor2 and GradientMode are kept but never painted in this stub; the library shades
        ''' cells from BackColor to BackColor2 as the gradient mode sets.
        ''' </summary>
        Public Property BackColor2 As Color
        Public Property ForeColor As Color
        Public Property GradientMode As GradientModeEnum
        Public Property HorizontalAlignment As AlignHorzEnum

        Friend Function Clone() As Style
            Return DirectCast(MemberwiseClone(), Style)
        End Function
    End Class

    Public Class ValueItems
        Public ReadOnly Property Values As List(Of ValueItem) = New List(Of ValueItem)
    End Class

    Public Class ValueItem
        Public Property Value As Object
        Public Property DisplayValue As Object
    End Class

    Public Class PreviewInfo
        Public Property Location As Point
        Public Property Size As Size
        Public Property ZoomFactor As Double = 1.0R
    End Class

    Public Class PrintInfo
        Public Property PageSettings As System.Drawing.Printing.PageSettings
    End Class

End Namespace
