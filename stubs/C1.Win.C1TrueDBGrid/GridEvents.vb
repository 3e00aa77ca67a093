' Stand-in for the ComponentOne True DBGrid library (C1.Win.C1TrueDBGrid): the grid's event arguments and enums.

Namespace C1.Win.C1TrueDBGrid

    ''' <summary>Raised for a cell's text; a handler may replace Value.</summary>
    Public Class FormatTextEventArgs
        Inherits EventArgs

        Friend Sub New(colIndex As Integer, column As C1DataColumn, row As Integer, value As String)
            Me.ColIndex = colIndex
            Me.Column = column
            Me.Row = row
            Me.Value = value
        End Sub

        Public ReadOnly Property ColIndex As Integer
        Public ReadOnly Property Column As C1DataColumn
        Public ReadOnly Property Row As Integer
        Public Property Value As String
    End Class

    ''' <summary>Raised for each row painted while FetchRowStyles is on; a handler colours CellStyle.</summary>
    Public Class FetchRowStyleEventArgs
        Inherits EventArgs

        Friend Sub New(row As Integer, cellStyle As Style)
            Me.Row = row
            Me.CellStyle = cellStyle
        End Sub

        Public ReadOnly Property Row As Integer
        Public ReadOnly Property CellStyle As Style
    End Class

    ''' <summary>Raised for each cell painted; a handler colours CellStyle.</summary>
    Public Class FetchCellStyleEventArgs
        Inherits EventArgs

        Friend Sub New(row As Integer, column As C1DisplayColumn, cellStyle As Style)
            Me.Row = row
            Me.Column = column
            Me.CellStyle = cellStyle
        End Sub

        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As C1DisplayColumn
        Public ReadOnly Property CellStyle As Style
    End Class

    ''' <summary>
    ''' Carries no LastRow or LastCol in this stub, unlike the library's event arguments.
    ''' </summary>
    Public Class RowColChangeEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' Has no ColIndex in this stub, unlike the library's event arguments.
    ''' </summary>
    Public Class ColEventArgs
        Inherits EventArgs
    End Class

    Public Enum MarqueeEnum
        DottedCellBorder
        SolidCellBorder
        HighlightRow
        HighlightRowRaiseCell
        NoMarquee
        FloatingEditor
        DottedRowBorder
    End Enum

    ''' <summary>
    ''' Extended is missing in this stub, unlike the library's enum.
    ''' </summary>
    Public Enum MultiSelectEnum
        None
        Simple
    End Enum

    Public Enum RowSizingEnum
        None
        AllRows
    End Enum

    Public Enum AlignHorzEnum
        General
        Near
        Center
        Far
    End Enum

    Public Enum VisualStyle
        Office2007Blue
        Office2010Silver
    End Enum

    Public Enum GradientModeEnum
        None
    End Enum

    Public Enum RowTypeEnum
        DataRow
    End Enum

    Public Enum DataViewEnum
        Normal
        GroupBy
    End Enum

End Namespace
