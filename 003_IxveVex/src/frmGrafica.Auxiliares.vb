Partial Public Class frmGrafica
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Points regActual at the row of dt that holds the client shown in txtAbonado, so the
    ''' navigation buttons go on from the client just found. A client not in dt leaves it as is.
    ''' </summary>
    Private Sub setIndexAbonado()
        For i As Integer = 0 To dt.Rows.Count - 1
            If dt.Rows(i).Item("client").ToString = txtAbonado.Text Then
                regActual = i
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes one table into sheet indice (from 0) of the forecast log workbook: the column
    ''' names on the first row, then one row per record. The sheet takes the table's name.
    ''' </summary>
    Private Sub ExportarLogPrevision(ByVal indice As Integer, ByVal tabla As DataTable)
        Dim hoja As Object = objLibroExcelLog.Worksheets(indice + 1)
        If tabla.TableName <> "" Then hoja.Name = tabla.TableName
        For c As Integer = 0 To tabla.Columns.Count - 1
            hoja.Cells(1, c + 1).Value = tabla.Columns(c).ColumnName
        Next
        For f As Integer = 0 To tabla.Rows.Count - 1
            For c As Integer = 0 To tabla.Columns.Count - 1
                hoja.Cells(f + 2, c + 1).Value = tabla.Rows(f).Item(c)
            Next
        Next
    End Sub

End Class
