Imports C1.Win.C1TrueDBGrid

Public Class GridTests

    ''' <summary>The readings preview binds its table through SetDataBinding as btnPrevisualizar does, and the form's
    ''' FetchRowStyle shades the row that starts a customer.</summary>
    <Fact>
    Public Sub LecturasPreviewShadesCustomerRows()
        Using form As New Global.IxveVex.frmExportarLecturasXML()
            Dim grid As C1TrueDBGrid = CType(form.Controls.Find("gridDatos", True).Single(), C1TrueDBGrid)
            Dim dt As New DataTable
            dt.Columns.Add("CUPS")
            dt.Columns.Add("CodAbonado", GetType(Integer))
            dt.Columns.Add("Periodo")
            dt.Rows.Add("ES0021000000000001AB", 7, "1")
            dt.Rows.Add(Nothing, DBNull.Value, "2")

            grid.SetDataBinding(New DataView(dt), "", True)

            ' Painted without the current row's highlight, row 0 shows the handler's colour and row 1 the grid's own.
            grid.SelectedRows.Clear()
            Dim view As DataGridView = grid.Controls.OfType(Of DataGridView)().Single()
            Using bmp As New Bitmap(view.Width, view.Height)
                view.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
                Dim fondo = Function(row As Integer)
                                Dim r As Rectangle = view.GetCellDisplayRectangle(2, row, False)
                                Return bmp.GetPixel(r.Right - 3, r.Top + r.Height \ 2).ToArgb()
                            End Function
                Assert.Equal(Color.SkyBlue.ToArgb(), fondo(0))
                Assert.NotEqual(Color.SkyBlue.ToArgb(), fondo(1))
            End Using
        End Using
    End Sub

End Class
