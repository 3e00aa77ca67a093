' Handles the Excel import panel, record navigation and date and code display in the grid. The
' file dialog opens the chosen workbook in objExcel only to list its sheet names in cbHoja; the
' path kept in nombreExcel is then read again through the ACE OLE DB provider into dtImport. The
' first two columns of dtImport are renamed before generacionAutomatica or generacionManual takes
' over. Both import buttons depend on the file dialog having run first, because nombreExcel and
' the sheet list are set only there. Navigation steps through dtRutaLec or dtCT, as chosen by
' navegarPor, and refreshes the client filter and the view.
Imports C1.Win.C1TrueDBGrid
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.Windows.Forms
Imports System.Data.OleDb

Partial Public Class frmGenerarD1
    Inherits System.Windows.Forms.Form

#Region "Importar desde Excel"

    Private Sub selectAll_Click(sender As Object, e As EventArgs) Handles selectAll.Click

        Try

            ' Adds each row index from 0 to RowCount - 1 to the selection; with an empty grid the
            ' loop does not run.
            For i As Integer = 0 To gridDatos.RowCount - 1
                gridDatos.SelectedRows.Add(i)
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub


    Private Sub unselectAll_Click(sender As Object, e As EventArgs) Handles unselectAll.Click

        Try

            gridDatos.SelectedRows.Clear()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    Private Sub ImportarEx_Click(sender As Object, e As EventArgs) Handles ImportarEx.Click
        Try
            ' Each click toggles the panel. BringToFront runs before showing it, so it appears
            ' above any overlapping controls.
            If pnlImportarExcel.Visible = False Then
                pnlImportarExcel.BringToFront()
                pnlImportarExcel.Visible = True
            Else
                pnlImportarExcel.Visible = False
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try


    End Sub

    Private Sub btnRutaExcel_Click(sender As Object, e As EventArgs) Handles btnRutaExcel.Click

        With Explorer
            .Title = "Seleccionar archivos"
            .Filter = "Archivos Excel(*.xls;*.xlsx)|*.xls;*.xlsx|Todos los archivos (*.*)|*.*"
            .Multiselect = False
            .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop

            ' Cancelling the dialog leaves nombreExcel, the path box and the sheet combo as they
            ' were.
            If .ShowDialog = Windows.Forms.DialogResult.OK Then

                nombreExcel = .FileName
                txtRutaExcel.Text = nombreExcel

                'abro el archivo excel
                objExcel.Workbooks.Open(.FileName)

                ' The combo is cleared before refilling so that sheets from a previously chosen
                ' workbook do not remain listed.
                cbHoja.Items.Clear()
                'Agrego las hojas de excel al combo
                For Each hoja In objExcel.Sheets
                    cbHoja.Items.Add(hoja.Name)
                Next

            End If

        End With

    End Sub

    Private Sub btnImportarAuto_Click(sender As Object, e As EventArgs) Handles btnImportarauto.Click

        Try

            ' Exits without a message if no file has been chosen or no sheet is selected.
            If txtRutaExcel.Text = "" OrElse cbHoja.SelectedIndex = -1 Then Exit Sub

            'obtengo hoja seleccionada
            nombreHoja = cbHoja.SelectedItem.ToString


            dtImport = New DataTable
            Dim conexionCadena As String
            ' HDR=NO makes the provider treat the first sheet row as data, so a header row, if
            ' present, is imported as an ordinary row. IMEX=1 reads columns of mixed types as
            ' text.
            conexionCadena = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & nombreExcel & ";Extended Properties='Excel 8.0;HDR=NO;IMEX=1'"
            ' In the ACE Excel syntax, a whole worksheet is addressed as [SheetName$].
            Dim da As New OleDb.OleDbDataAdapter("SELECT * FROM [" & nombreHoja & "$]", conexionCadena)
            da.Fill(dtImport)

            'Renombro las columnas
            dtImport.Columns(0).ColumnName = "CUPS"
            ' Columns are renamed by position, so the sheet needs at least two columns. With only
            ' one column this line throws, the message is shown, and generation is skipped.
            dtImport.Columns(1).ColumnName = "Estado"

            generacionAutomatica()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    Private Sub btnImportarManual_Click(sender As Object, e As EventArgs) Handles btnImportarManual.Click

        Try

            If txtRutaExcel.Text = "" OrElse cbHoja.SelectedIndex = -1 Then Exit Sub

            'obtengo hoja seleccionada
            nombreHoja = cbHoja.SelectedItem.ToString

            dtImport = New DataTable
            Dim conexionCadena As String
            ' The only difference from the automatic import is HDR=YES. The first row is taken as
            ' headers and not imported, and those headers are then replaced by the renames below.
            conexionCadena = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & nombreExcel & ";Extended Properties='Excel 8.0;HDR=YES;IMEX=1'"
            Dim da As New OleDb.OleDbDataAdapter("SELECT * FROM [" & nombreHoja & "$]", conexionCadena)
            da.Fill(dtImport)

            'Renombro las columnas
            dtImport.Columns(0).ColumnName = "CUPS"
            dtImport.Columns(1).ColumnName = "Estado"

            generacionManual()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try


    End Sub

    ''' <summary>
    ''' Lowers the COM reference count of obj and then forces a garbage collection in Finally,
    ''' whether or not the release throws.
    ''' </summary>
    Private Sub ReleaseObject(ByVal obj As Object)

        Try

            Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing

        Catch ex As Exception
            obj = Nothing

        Finally
            GC.Collect()
        End Try

    End Sub

#End Region


#Region "Navegador"

    ''' <summary>
    ''' One handler serves all four buttons and tells them apart by the upper-cased control name.
    ''' navegarPor picks the table: 1 for dtRutaLec, 2 for dtCT. Any other value exits without
    ''' refreshing the view.
    ''' </summary>
    Private Sub navi_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Primero.Click, Anterior.Click, Siguiente.Click, Ultimo.Click

        Select Case navegarPor

            Case 1 'Ruta de lectura

                If dtRutaLec.Rows.Count = 0 Then Exit Sub

                ' Syncs filaRL with the code currently in txtCodRL, so a code typed into the box
                ' is the starting point. If no row matches, filaRL keeps its previous value.
                For i As Integer = 0 To dtRutaLec.Rows.Count - 1
                    If dtRutaLec(i).Item("Codigo") = txtCodRL.Text Then
                        filaRL = i
                        Exit For
                    End If
                Next

                ' Moves are clamped to the table's bounds. With 5 rows and the current row at
                ' index 4, Siguiente stays at 4, and Anterior at index 0 stays at 0.
                Select Case sender.Name.toUpper
                    Case "SIGUIENTE"
                        If filaRL < dtRutaLec.Rows.Count - 1 Then
                            filaRL += 1
                        Else
                            filaRL = dtRutaLec.Rows.Count - 1
                        End If
                    Case "ANTERIOR"
                        If filaRL > 0 Then
                            filaRL -= 1
                        Else
                            filaRL = 0
                        End If
                    Case "PRIMERO"
                        filaRL = 0
                    Case "ULTIMO"
                        filaRL = dtRutaLec.Rows.Count - 1
                End Select

                ' limpieza is True only while the code and name boxes are being written.
                limpieza = True
                txtCodRL.Text = dtRutaLec(filaRL).Item("Codigo")
                txtNomRL.Text = dtRutaLec(filaRL).Item("Nombre")
                limpieza = False

                'Filtrar los clientes en el combo
                FiltrarClientes()

            Case 2 'Centro de Trabajo

                If dtCT.Rows.Count = 0 Then Exit Sub

                ' Does the same sync as the route case, using txtCodCT and filaCT.
                For i As Integer = 0 To dtCT.Rows.Count - 1
                    If dtCT(i).Item("Codigo") = txtCodCT.Text Then
                        filaCT = i
                        Exit For
                    End If
                Next

                Select Case sender.Name.toUpper
                    Case "SIGUIENTE"
                        If filaCT < dtCT.Rows.Count - 1 Then
                            filaCT += 1
                        Else
                            filaCT = dtCT.Rows.Count - 1
                        End If
                    Case "ANTERIOR"
                        If filaCT > 0 Then
                            filaCT -= 1
                        Else
                            filaCT = 0
                        End If
                    Case "PRIMERO"
                        filaCT = 0
                    Case "ULTIMO"
                        filaCT = dtCT.Rows.Count - 1
                End Select

                limpieza = True
                txtCodCT.Text = dtCT(filaCT).Item("Codigo")
                txtNomCT.Text = dtCT(filaCT).Item("Nombre")
                limpieza = False

                'Filtrar los clientes en el combo
                FiltrarClientes()

            Case Else
                Exit Sub
        End Select

        ' The view is re-run only when the grid already holds rows, so it is not started on an
        ' empty grid.
        If gridDatos.RowCount > 0 Then
            Visualizar.PerformClick()
        End If

    End Sub

#End Region


#Region "Grilla"

    Private Sub gridDatos_FormatText(sender As System.Object, e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles gridDatos.FormatText

        Try

            ' The date test comes before the column test, so a date in column 4 is shown as
            ' dd/MM/yyyy. Numeric values 1 and 2 in column 4 become "M" and "B", and any other
            ' number is shown unchanged; for example, 2 is shown as "B".
            If IsDate(e.Value) Then
                e.Value = Date.Parse(e.Value).ToString("dd/MM/yyyy")
            ElseIf e.ColIndex = 4 AndAlso IsNumeric(e.Value) Then
                If e.Value = 1 Then
                    e.Value = "M"
                ElseIf e.Value = 2 Then
                    e.Value = "B"
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

#End Region


End Class
