' Stand-in for Excel automation (Microsoft.Office.Interop.Excel): only the members the programs call.
' Excel itself is not needed: each workbook is a ClosedXML workbook in memory, Workbooks.Open reads an .xlsx and
' Workbook.SaveAs writes one. Visible = True shows nothing. A new workbook has one sheet, "Hoja1".
' Sheets and rows are numbered from 1, as in Excel; a cell given the text format "@" keeps a text value as text.
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlBordersIndex
        xlDiagonalDown = 5
        xlDiagonalUp = 6
        xlEdgeLeft = 7
        xlEdgeTop = 8
        xlEdgeBottom = 9
        xlEdgeRight = 10
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
        xlLineStyleNone = -4142
    End Enum

    Public Enum XlSheetVisibility
        xlSheetVisible = -1
    End Enum

    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks
        Public Property DisplayAlerts As Boolean = True
        ' Nothing is ever shown: the workbooks stay in memory until saved.
        Public Property Visible As Boolean

        ''' <summary>The sheets of the active workbook (the last one added or opened).</summary>
        Public ReadOnly Property Sheets As Sheets
            Get
                If Workbooks.Count = 0 Then Throw New InvalidOperationException("No workbook is open.")
                Return Workbooks(Workbooks.Count).Worksheets
            End Get
        End Property

        Public Sub Quit()
            For Each libro As Workbook In Workbooks.Libros.ToList()
                libro.Close()
            Next
        End Sub
    End Class

    Public Class Workbooks
        Friend ReadOnly Libros As New List(Of Workbook)

        Public Function Add() As Workbook
            Dim xl As New XLWorkbook
            xl.Worksheets.Add("Hoja1")
            Return Nuevo(xl)
        End Function

        Public Function Open(Filename As String) As Workbook
            Return Nuevo(New XLWorkbook(Filename))
        End Function

        Private Function Nuevo(xl As XLWorkbook) As Workbook
            Dim libro As New Workbook(xl, Sub(l) Libros.Remove(l))
            Libros.Add(libro)
            Return libro
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Libros.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Workbook
            Get
                ' Only a 1-based position works, and a workbook name, which Excel also accepts,
                ' fails in CInt.
                Return Libros(CInt(Index) - 1)
            End Get
        End Property
    End Class

    Public Class Workbook
        Private ReadOnly xl As XLWorkbook
        Private ReadOnly alCerrar As Action(Of Workbook)

        Friend Sub New(xl As XLWorkbook, alCerrar As Action(Of Workbook))
            Me.xl = xl
            Me.alCerrar = alCerrar
            Worksheets = New Sheets(xl)
        End Sub

        Public ReadOnly Property Worksheets As Sheets

        Public Sub SaveAs(Filename As Object)
            xl.SaveAs(CStr(Filename))
        End Sub

        ''' <summary>
        ''' SaveChanges is ignored, so anything not written by SaveAs is lost even when True is
        ''' passed, whereas Excel then saves the workbook.
        ''' </summary>
        Public Sub Close(Optional SaveChanges As Object = Nothing)
            alCerrar(Me)
            xl.Dispose()
        End Sub
    End Class

    Public Class Sheets
        Implements IEnumerable(Of Worksheet)
        Private ReadOnly xl As XLWorkbook

        Friend Sub New(xl As XLWorkbook)
            Me.xl = xl
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return xl.Worksheets.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Worksheet
            Get
                ' Only a position works here, whereas Excel also accepts a sheet name.
                Return New Worksheet(xl.Worksheet(CInt(Index)))
            End Get
        End Property

        Public Function Add() As Worksheet
            ' The new sheet goes after the last one, whereas Excel's Add with no arguments inserts
            ' it before the active sheet.
            Dim n As Integer = xl.Worksheets.Count + 1
            While xl.Worksheets.Contains("Hoja" & n)
                n += 1
            End While
            Return New Worksheet(xl.Worksheets.Add("Hoja" & n))
        End Function

        Public Function GetEnumerator() As IEnumerator(Of Worksheet) Implements IEnumerable(Of Worksheet).GetEnumerator
            Return xl.Worksheets.Select(Function(h) New Worksheet(h)).ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class Worksheet
        Private ReadOnly hoja As IXLWorksheet

        Friend Sub New(hoja As IXLWorksheet)
            Me.hoja = hoja
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return hoja.Name
            End Get
        End Property

        ''' <summary>An address such as "A1" or "B1:C10".</summary>
        Public ReadOnly Property Range(Cell1 As Object) As Range
            Get
                Return New Range(hoja.Range(CStr(Cell1)))
            End Get
        End Property

        Public WriteOnly Property Visible As XlSheetVisibility
            Set(value As XlSheetVisibility)
                hoja.Visibility = If(value = XlSheetVisibility.xlSheetVisible, XLWorksheetVisibility.Visible, XLWorksheetVisibility.Hidden)
            End Set
        End Property

        Public Sub Activate()
            hoja.SetTabActive()
        End Sub
    End Class

    Public Class Range
        Private ReadOnly rango As IXLRange

        Friend Sub New(rango As IXLRange)
            Me.rango = rango
        End Sub

        ''' <summary>Reads the first cell; a value written goes to every cell of the range.</summary>
        Public Property Value As Object
            Get
                ' Excel returns a two-dimensional array for a range of several cells; here only
                ' the first cell's value comes back.
                Return rango.FirstCell().Value
            End Get
            Set(valor As Object)
                For Each celda As IXLCell In rango.Cells()
                    If valor Is Nothing OrElse TypeOf valor Is DBNull Then
                        celda.Value = String.Empty
                    ElseIf Not TypeOf valor Is String Then
                        celda.SetValue(valor)
                    ElseIf celda.Style.NumberFormat.Format = "@" Then
                        celda.SetValue(CStr(valor))
                    Else
                        ' Like Excel, a text that reads as a number or date in a cell of the general format becomes one.
                        celda.Value = valor
                    End If
                Next
            End Set
        End Property

        Public WriteOnly Property NumberFormat As Object
            Set(formato As Object)
                rango.Style.NumberFormat.Format = CStr(formato)
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(rango)
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(rango)
            End Get
        End Property

        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders(rango)
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                ' Cells and Columns both return the range itself rather than Excel's per-cell or
                ' per-column collection.
                Return Me
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return Me
            End Get
        End Property

        Public Sub [Select]()
            rango.Select()
        End Sub

        ''' <summary>Widens each column of the range to fit the cells of the range.</summary>
        Public Sub AutoFit()
            Dim primera As Integer = rango.RangeAddress.FirstAddress.RowNumber
            Dim ultima As Integer = rango.RangeAddress.LastAddress.RowNumber
            For Each columna As IXLRangeColumn In rango.Columns()
                rango.Worksheet.Column(columna.ColumnNumber()).AdjustToContents(primera, ultima)
            Next
        End Sub
    End Class

    Public Class Font
        Private ReadOnly rango As IXLRange

        Friend Sub New(rango As IXLRange)
            Me.rango = rango
        End Sub

        Public Property Bold As Object
            Get
                ' Excel gives Null when the cells differ in boldness; here the first cell decides.
                Return rango.FirstCell().Style.Font.Bold
            End Get
            Set(value As Object)
                rango.Style.Font.Bold = CBool(value)
            End Set
        End Property
    End Class

    Public Class Interior
        Private ReadOnly rango As IXLRange

        Friend Sub New(rango As IXLRange)
            Me.rango = rango
        End Sub

        ''' <summary>Excel's 56-colour palette: ColorIndex n is the workbook's indexed colour n + 7.</summary>
        Public WriteOnly Property ColorIndex As Object
            Set(value As Object)
                rango.Style.Fill.BackgroundColor = XLColor.FromIndex(CInt(value) + 7)
            End Set
        End Property
    End Class

    Public Class Borders
        Private ReadOnly rango As IXLRange

        Friend Sub New(rango As IXLRange)
            Me.rango = rango
        End Sub

        Default Public ReadOnly Property Item(Index As XlBordersIndex) As Border
            Get
                Return New Border(rango, Index)
            End Get
        End Property
    End Class

    Public Class Border
        Private ReadOnly rango As IXLRange
        Private ReadOnly lado As XlBordersIndex

        Friend Sub New(rango As IXLRange, lado As XlBordersIndex)
            Me.rango = rango
            Me.lado = lado
        End Sub

        ''' <summary>xlContinuous draws a thin line on that edge of the range (diagonals: in every cell); xlLineStyleNone removes it.</summary>
        Public WriteOnly Property LineStyle As Object
            Set(value As Object)
                ' Every style but xlContinuous, such as a dashed or double line, removes the
                ' border, whereas Excel draws that style.
                Dim estilo As XLBorderStyleValues = If(CInt(value) = XlLineStyle.xlContinuous, XLBorderStyleValues.Thin, XLBorderStyleValues.None)
                Select Case lado
                    Case XlBordersIndex.xlEdgeLeft : rango.FirstColumn().Style.Border.LeftBorder = estilo
                    Case XlBordersIndex.xlEdgeRight : rango.LastColumn().Style.Border.RightBorder = estilo
                    Case XlBordersIndex.xlEdgeTop : rango.FirstRow().Style.Border.TopBorder = estilo
                    Case XlBordersIndex.xlEdgeBottom : rango.LastRow().Style.Border.BottomBorder = estilo
                    Case XlBordersIndex.xlDiagonalDown, XlBordersIndex.xlDiagonalUp
                        Dim borde As IXLBorder = rango.Style.Border
                        If lado = XlBordersIndex.xlDiagonalDown Then borde.DiagonalDown = (estilo <> XLBorderStyleValues.None) Else borde.DiagonalUp = (estilo <> XLBorderStyleValues.None)
                        If estilo <> XLBorderStyleValues.None Then borde.DiagonalBorder = estilo
                End Select
            End Set
        End Property
    End Class

End Namespace
