' Stand-in for the ComponentOne Excel library (C1.C1Excel): a book of sheets, rows, columns, cells and styles kept
' in memory; Save hands the writing of the .xlsx file on to ClosedXML.
Imports System.ComponentModel
Imports System.IO
Imports ClosedXML.Excel

Namespace C1.C1Excel

    Public Class C1XLBook
        Inherits Component

        Public Sub New()
            Sheets = New XLSheetCollection()
        End Sub

        ''' <summary>
        ''' In this stub, Save never reads this property, so the file it writes is the same for any
        ''' value. In C1Excel, the mode sets which Excel version's sheet limits the book follows.
        ''' </summary>
        Public Property CompatibilityMode As CompatibilityMode = CompatibilityMode.Excel2007
        Public ReadOnly Property Sheets As XLSheetCollection

        ''' <summary>Writes the book as an Office Open XML workbook (whatever the file's extension).</summary>
        Public Sub Save(fileName As String)
            Using wb As New XLWorkbook()
                For Each sheet As XLSheet In Sheets
                    Dim ws As IXLWorksheet = wb.Worksheets.Add(sheet.Name)
                    For Each c In sheet.ColumnMap
                        If c.Value.Style IsNot Nothing Then c.Value.Style.ApplyTo(ws.Column(c.Key + 1).Style)
                    Next
                    For Each r In sheet.RowMap
                        If r.Value.Style IsNot Nothing Then r.Value.Style.ApplyTo(ws.Row(r.Key + 1).Style)
                    Next
                    For Each entry In sheet.Cells
                        Dim cell As IXLCell = ws.Cell(entry.Key.Item1 + 1, entry.Key.Item2 + 1)
                        Dim value As Object = entry.Value.Value
                        If TypeOf value Is String Then
                            cell.SetValue(CStr(value))
                        ElseIf TypeOf value Is Date Then
                            cell.SetValue(CDate(value))
                        ElseIf TypeOf value Is Boolean Then
                            cell.SetValue(CBool(value))
                        ElseIf value IsNot Nothing AndAlso Not IsDBNull(value) AndAlso IsNumeric(value) Then
                            cell.SetValue(CDbl(value))
                        ElseIf value IsNot Nothing AndAlso Not IsDBNull(value) Then
                            cell.SetValue(value.ToString())
                        End If
                        If entry.Value.Style IsNot Nothing Then entry.Value.Style.ApplyTo(cell.Style)
                    Next
                Next
                Using file As New FileStream(fileName, FileMode.Create, FileAccess.ReadWrite)
                    wb.SaveAs(file)
                End Using
            End Using
        End Sub
    End Class

    Public Class XLSheetCollection
        Implements IEnumerable

        Private ReadOnly list As New List(Of XLSheet) From {New XLSheet("Sheet1")}

        Default Public ReadOnly Property Item(index As Integer) As XLSheet
            Get
                Return list(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    ''' <summary>A sheet; rows, columns and cells are numbered from 0 and made when first used.</summary>
    Public Class XLSheet
        Friend ReadOnly Cells As New SortedDictionary(Of Tuple(Of Integer, Integer), XLCell)
        Friend ReadOnly RowMap As New SortedDictionary(Of Integer, XLRow)
        Friend ReadOnly ColumnMap As New SortedDictionary(Of Integer, XLColumn)

        Friend Sub New(name As String)
            Me.Name = name
        End Sub

        Public Property Name As String

        Default Public ReadOnly Property Item(row As Integer, col As Integer) As XLCell
            Get
                Dim key As Tuple(Of Integer, Integer) = Tuple.Create(row, col)
                Dim cell As XLCell = Nothing
                If Not Cells.TryGetValue(key, cell) Then
                    cell = New XLCell()
                    Cells(key) = cell
                End If
                Return cell
            End Get
        End Property

        Public ReadOnly Property Rows(index As Integer) As XLRow
            Get
                If Not RowMap.ContainsKey(index) Then RowMap(index) = New XLRow()
                Return RowMap(index)
            End Get
        End Property

        Public ReadOnly Property Columns(index As Integer) As XLColumn
            Get
                If Not ColumnMap.ContainsKey(index) Then ColumnMap(index) = New XLColumn()
                Return ColumnMap(index)
            End Get
        End Property
    End Class

    Public Class XLRow
        Public Property Style As XLStyle
    End Class

    Public Class XLColumn
        Public Property Style As XLStyle
    End Class

    Public Class XLCell
        Public Property Value As Object
        Public Property Style As XLStyle
    End Class

    Public Class XLStyle
        Private ReadOnly book As C1XLBook

        Public Sub New(book As C1XLBook)
            Me.book = book
        End Sub

        Public Property AlignHorz As XLAlignHorzEnum = XLAlignHorzEnum.General
        Public Property Font As Font
        ''' <summary>Number or date format, e.g. "dd/MM/yyyy".</summary>
        Public Property Format As String

        Friend Sub ApplyTo(target As IXLStyle)
            Select Case AlignHorz
                Case XLAlignHorzEnum.Center : target.Alignment.Horizontal = XLAlignmentHorizontalValues.Center
            End Select
            If Font IsNot Nothing Then
                target.Font.FontName = Font.Name
                target.Font.FontSize = Font.SizeInPoints
                target.Font.Bold = Font.Bold
                target.Font.Italic = Font.Italic
            End If
            If Not String.IsNullOrEmpty(Format) Then target.NumberFormat.Format = Format
        End Sub
    End Class

    Public Enum CompatibilityMode
        Excel2007
    End Enum

    Public Enum XLAlignHorzEnum
        General
        Center
    End Enum

End Namespace
