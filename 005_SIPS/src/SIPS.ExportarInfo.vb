' Exports every loaded page of subscribers to an .xlsx workbook, optionally after totalling each
' subscriber's active consumption per period over the last year, and handles the buttons of the
' export and Excel-import panels. Each export step exists twice: one copy works on toddo with
' chkExportarConsumos and ExportarInfoBG, the other on toddoV1 with their V1 counterparts. Both
' copies share getConsumos, ordenaConsumos and the cargandoTodo flag. All pages must be loaded
' before the workbook is built, because both the header and the rows are read from Paginas. The
' import button only validates its inputs, stores them in form fields and starts a new
' BackgroundWorker.
Imports System.IO
Imports System.Drawing.Printing
Imports System.Drawing
Imports C1.C1Excel
Imports System.Reflection
Imports System.ComponentModel

Partial Public Class SIPS
    Inherits System.Windows.Forms.Form

#Region "Subs"
    ''' <summary>
    ''' Loads every page of toddo and optionally fills the consumption totals. It then writes one
    ''' header row of property names and one row per subscriber, saves the book under
    ''' ExportacionesSIPS and opens it. Any exception is shown in a message box and never reaches
    ''' the caller.
    ''' </summary>
    Private Sub ExportarInfoExcel()
        Try
            ' cargarTodasPaginas catches its own errors, so the export goes on with whatever pages
            ' were loaded.
            cargarTodasPaginas()

            If chkExportarConsumos.Checked Then
                'Consumos
                Dim lin As Integer = 1
                For Each pag As Pagina In toddo.Paginas
                    For Each abo As Abonado In pag.Abonados
                        Dim consus As Consumos = getConsumos(abo.CUPS)
                        ' An exception while fetching or sorting readings ends the whole export in
                        ' the Catch below, before any file is written.
                        Dim consumos As Consumos = ordenaConsumos(consus.lecturas)
                        Dim nDatosCoincidentes As Integer = 0
                        Dim consumoTA1 As Double = 0
                        Dim consumoTA2 As Double = 0
                        Dim consumoTA3 As Double = 0
                        Dim consumoTA4 As Double = 0
                        Dim consumoTA5 As Double = 0
                        Dim consumoTA6 As Double = 0
                        Dim fechaFin As DateTime
                        For Each con As Lectura In consumos.lecturas
                            ' Readings whose fechaFin text does not parse as a date are skipped
                            ' and add nothing.
                            If DateTime.TryParse(con.fechaFin, fechaFin) Then
                                ' The window is measured from the current instant, time included:
                                ' a reading that ended 364 days ago counts, one that ended 366
                                ' days ago does not.
                                If fechaFin >= Now.AddYears(-1) Then
                                    'Sumamos 12 meses
                                    nDatosCoincidentes += 1
                                    ' Only a value whose text form is empty is replaced by 0; any
                                    ' other value is added as it is, so a blank activa1 adds 0 and
                                    ' 120 adds 120.
                                    consumoTA1 += IIf(con.activa1.ToString() <> "", con.activa1, 0)
                                    consumoTA2 += IIf(con.activa2.ToString() <> "", con.activa2, 0)
                                    consumoTA3 += IIf(con.activa3.ToString() <> "", con.activa3, 0)
                                    consumoTA4 += IIf(con.activa4.ToString() <> "", con.activa4, 0)
                                    consumoTA5 += IIf(con.activa5.ToString() <> "", con.activa5, 0)
                                    consumoTA6 += IIf(con.activa6.ToString() <> "", con.activa6, 0)
                                End If
                            End If
                        Next
                        ' The totals overwrite the subscriber's stored values before the workbook
                        ' is built, and a subscriber with no qualifying reading gets 0 in every
                        ' period.
                        abo.consumoP1 = consumoTA1
                        abo.consumoP2 = consumoTA2
                        abo.consumoP3 = consumoTA3
                        abo.consumoP4 = consumoTA4
                        abo.consumoP5 = consumoTA5
                        abo.consumoP6 = consumoTA6

                        ExportarInfoBG.ReportProgress(lin)
                        lin += 1

                        ' Cancelling leaves without building or saving a workbook, but the totals
                        ' already written to earlier subscribers stay in place.
                        If ExportarInfoBG.CancellationPending Then
                            Exit Sub
                        End If
                    Next
                Next
                'Fin consumos
            End If

            Dim book As New C1XLBook
            ' Excel 2007 mode produces the .xlsx format that matches the file extension used
            ' below.
            book.CompatibilityMode = CompatibilityMode.Excel2007

            'Fijamos el estilo de la cabecera
            Dim header As New C1.C1Excel.XLStyle(book)
            header.AlignHorz = XLAlignHorzEnum.Center
            header.Font = New Font("Arial", 12)
            book.Sheets(0).Rows(0).Style = header

            'Fijamos el estilo de las fechas
            Dim f As New C1.C1Excel.XLStyle(book)
            f.AlignHorz = XLAlignHorzEnum.Center
            f.Format = "dd/MM/yyyy"

            'Añadimos la cabecera
            Dim props As PropertyInfo() = toddo.Paginas.Item(paginaMostrada).Abonados.First.GetProperties()
            For i As Integer = 0 To props.GetUpperBound(0)
                book.Sheets(0)(0, i).Value = props(i).Name
                ' Only DateTime columns get the dd/MM/yyyy style; the header row keeps its own
                ' style.
                If props(i).PropertyType = GetType(DateTime) Then book.Sheets(0).Columns(i).Style = f
            Next
            ' lin2 is incremented before writing, so the first subscriber lands in row 1 just
            ' under the header, and numbering continues across pages.
            Dim lin2 As Integer = 0
            For Each pag As Pagina In toddo.Paginas
                For Each abo As Abonado In pag.Abonados
                    lin2 += 1
                    Dim props2 As Object() = abo.GetPropertiesValues()
                    For i As Integer = 0 To props2.GetUpperBound(0)
                        book.Sheets(0)(lin2, i).Value = props2(i)
                    Next
                Next
            Next

            ' The name is the prefix plus year, day of year and HHmmss time: at 14:05:09 on day 45
            ' of year Y it becomes "SIPS - Y_45_140509.xlsx".
            Dim filename As String = "SIPS - "
            ' The export folder is created on first use, so Save never fails for a missing
            ' directory.
            If Not Directory.Exists(Datos.AppPath(True) & "ExportacionesSIPS") Then
                Directory.CreateDirectory(Datos.AppPath(True) & "ExportacionesSIPS")
            End If
            filename = Path.Combine(Datos.AppPath(True) & "ExportacionesSIPS", String.Format("{0}{1}_{2}_{3:HHmmss}.xlsx", filename, Date.Now.Year, Date.Now.DayOfYear, Date.Now))

            book.Save(filename)
            ' Opens the saved workbook with whatever program the system associates with .xlsx
            ' files.
            System.Diagnostics.Process.Start(filename)

            'Lo enviamos al disco duro y abrimos
            MessageBox.Show("Proceso completado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of ExportarInfoExcel over toddoV1, paginaMostradaV1, chkExportarConsumosV1 and
    ''' ExportarInfoBGV1. Any change to one copy has to be repeated in the other.
    ''' </summary>
    Private Sub ExportarInfoExcelV1()
        Try
            cargarTodasPaginasV1()

            If chkExportarConsumosV1.Checked Then
                'Consumos
                Dim lin As Integer = 1
                For Each pag As Pagina In toddoV1.Paginas
                    For Each abo As Abonado In pag.Abonados
                        Dim consus As Consumos = getConsumos(abo.CUPS)
                        Dim consumos As Consumos = ordenaConsumos(consus.lecturas)
                        Dim nDatosCoincidentes As Integer = 0
                        Dim consumoTA1 As Double = 0
                        Dim consumoTA2 As Double = 0
                        Dim consumoTA3 As Double = 0
                        Dim consumoTA4 As Double = 0
                        Dim consumoTA5 As Double = 0
                        Dim consumoTA6 As Double = 0
                        Dim fechaFin As DateTime
                        For Each con As Lectura In consumos.lecturas
                            If DateTime.TryParse(con.fechaFin, fechaFin) Then
                                If fechaFin >= Now.AddYears(-1) Then
                                    'Sumamos 12 meses
                                    nDatosCoincidentes += 1
                                    consumoTA1 += IIf(con.activa1.ToString() <> "", con.activa1, 0)
                                    consumoTA2 += IIf(con.activa2.ToString() <> "", con.activa2, 0)
                                    consumoTA3 += IIf(con.activa3.ToString() <> "", con.activa3, 0)
                                    consumoTA4 += IIf(con.activa4.ToString() <> "", con.activa4, 0)
                                    consumoTA5 += IIf(con.activa5.ToString() <> "", con.activa5, 0)
                                    consumoTA6 += IIf(con.activa6.ToString() <> "", con.activa6, 0)
                                End If
                            End If
                        Next
                        abo.consumoP1 = consumoTA1
                        abo.consumoP2 = consumoTA2
                        abo.consumoP3 = consumoTA3
                        abo.consumoP4 = consumoTA4
                        abo.consumoP5 = consumoTA5
                        abo.consumoP6 = consumoTA6

                        ExportarInfoBGV1.ReportProgress(lin)
                        lin += 1

                        If ExportarInfoBGV1.CancellationPending Then
                            Exit Sub
                        End If
                    Next
                Next
                'Fin consumos
            End If

            Dim book As New C1XLBook
            book.CompatibilityMode = CompatibilityMode.Excel2007

            'Fijamos el estilo de la cabecera
            Dim header As New C1.C1Excel.XLStyle(book)
            header.AlignHorz = XLAlignHorzEnum.Center
            header.Font = New Font("Arial", 12)
            book.Sheets(0).Rows(0).Style = header

            'Fijamos el estilo de las fechas
            Dim f As New C1.C1Excel.XLStyle(book)
            f.AlignHorz = XLAlignHorzEnum.Center
            f.Format = "dd/MM/yyyy"

            'Añadimos la cabecera
            Dim props As PropertyInfo() = toddoV1.Paginas.Item(paginaMostradaV1).Abonados.First.GetProperties()
            For i As Integer = 0 To props.GetUpperBound(0)
                book.Sheets(0)(0, i).Value = props(i).Name
                If props(i).PropertyType = GetType(DateTime) Then book.Sheets(0).Columns(i).Style = f
            Next
            Dim lin2 As Integer = 0
            For Each pag As Pagina In toddoV1.Paginas
                For Each abo As Abonado In pag.Abonados
                    lin2 += 1
                    Dim props2 As Object() = abo.GetPropertiesValues()
                    For i As Integer = 0 To props2.GetUpperBound(0)
                        book.Sheets(0)(lin2, i).Value = props2(i)
                    Next
                Next
            Next

            Dim filename As String = "SIPS - "
            If Not Directory.Exists(Datos.AppPath(True) & "ExportacionesSIPS") Then
                Directory.CreateDirectory(Datos.AppPath(True) & "ExportacionesSIPS")
            End If
            filename = Path.Combine(Datos.AppPath(True) & "ExportacionesSIPS", String.Format("{0}{1}_{2}_{3:HHmmss}.xlsx", filename, Date.Now.Year, Date.Now.DayOfYear, Date.Now))

            book.Save(filename)
            System.Diagnostics.Process.Start(filename)

            'Lo enviamos al disco duro y abrimos
            MessageBox.Show("Proceso completado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Scans dtcodigoEmpresaDistribuidoras row by row and returns the Nombre of the first row whose
    ''' Codigo equals codigo. It returns "" when no row matches or when an error occurs; errors are
    ''' also shown in a message box.
    ''' </summary>
    Private Function getcodigoEmpresaDistribuidora(codigo As Integer) As String
        Try
            For Each fila As DataRow In dtcodigoEmpresaDistribuidoras.Rows
                If fila("Codigo") = codigo Then
                    Return fila("Nombre").ToString
                End If
            Next
            Return ""
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Raises cargandoTodo while every page of toddo is loaded, then lowers it again once the loop
    ''' finishes.
    ''' </summary>
    Private Sub cargarTodasPaginas()
        Try
            cargandoTodo = True
            For Each pag As Pagina In toddo.Paginas
                ' nPagina counts from 1, so page 1 is loaded with index 0.
                cargarPagina(toddo, pag.nPagina - 1, False)
            Next
            cargandoTodo = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Same loading loop for toddoV1; it sets the same cargandoTodo flag used by the non-V1 load.
    ''' </summary>
    Private Sub cargarTodasPaginasV1()
        Try
            cargandoTodo = True
            For Each pag As Pagina In toddoV1.Paginas
                cargarPaginaV1(toddoV1, pag.nPagina - 1, False)
            Next
            cargandoTodo = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds toddoConsumos from scratch, adding the sorted readings only for subscribers that
    ''' have at least one. List positions therefore do not match subscriber positions, and
    ''' hayConsumos ends True only if something was added.
    ''' </summary>
    Private Sub cargarTodosConsumos()
        Try
            hayConsumos = False
            toddoConsumos = New TodoConsumos
            toddoConsumos.consumos = New List(Of Consumos)
            For Each pag As Pagina In toddo.Paginas
                For Each abo As Abonado In pag.Abonados
                    Dim consus As Consumos = getConsumos(abo.CUPS)
                    If consus.lecturas.Count > 0 Then
                        Dim consumos As Consumos = ordenaConsumos(consus.lecturas)
                        toddoConsumos.consumos.Add(consumos)
                        hayConsumos = True
                    End If
                Next
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' V1 counterpart: reads toddoV1 and fills toddoConsumosV1 and hayConsumosV1 under the same
    ''' rules.
    ''' </summary>
    Private Sub cargarTodosConsumosV1()
        Try
            hayConsumosV1 = False
            toddoConsumosV1 = New TodoConsumos
            toddoConsumosV1.consumos = New List(Of Consumos)
            For Each pag As Pagina In toddoV1.Paginas
                For Each abo As Abonado In pag.Abonados
                    Dim consus As Consumos = getConsumos(abo.CUPS)
                    If consus.lecturas.Count > 0 Then
                        Dim consumos As Consumos = ordenaConsumos(consus.lecturas)
                        toddoConsumosV1.consumos.Add(consumos)
                        hayConsumosV1 = True
                    End If
                Next
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

#End Region

#Region "Botones"
    ''' <summary>
    ''' Only hides the panel; no export state is reset.
    ''' </summary>
    Private Sub btnCerrarExportar_Click(sender As Object, e As EventArgs) Handles btnCerrarExportar.Click
        pnlExportar.Visible = False
    End Sub
    Private Sub btnCerrarExportarV1_Click(sender As Object, e As EventArgs) Handles btnCerrarExportarV1.Click
        pnlExportarV1.Visible = False
    End Sub
    ''' <summary>
    ''' Requires both a file and a sheet name and asks for confirmation. It then stores both in
    ''' ficheroImportar and hojaImportar, resets traspasados and reemplazarExistentes to 0, and
    ''' starts a freshly created BackgroundWorker.
    ''' </summary>
    Private Sub btnImportarCups_Click(sender As Object, e As EventArgs) Handles btnImportarCups.Click

        If txtFicheroImportar.Text = "" Then
            MessageBox.Show("Debe seleccionar un fichero", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        ElseIf txtHojaImportar.Text = "" Then
            MessageBox.Show("Debe indicar el nombre de la hoja", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        Else
            Try
                If MessageBox.Show("Se van a traspasar todos los CUPs del fichero Excel. ¿Desea continuar?", "Welnerio", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Cancel Then Exit Sub

                ficheroImportar = txtFicheroImportar.Text
                hojaImportar = txtHojaImportar.Text

                traspasados = 0

                ImportarExcelBG = New System.ComponentModel.BackgroundWorker
                ImportarExcelBG.WorkerReportsProgress = True

                reemplazarExistentes = 0
                ' The worker receives False as its argument.
                ImportarExcelBG.RunWorkerAsync(False)

                ' The panel is hidden and the file box cleared right after the worker starts,
                ' without waiting for the import to finish; the sheet name is kept.
                pnlImportarExcel.Visible = False
                txtFicheroImportar.Text = ""
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Toggles the import panel, placing it at a fixed position and bringing it in front of other
    ''' controls each time it is shown.
    ''' </summary>
    Private Sub btnImportarExcel_Click(sender As Object, e As EventArgs)
        If Not pnlImportarExcel.Visible Then
            pnlImportarExcel.Location = New Point(265, 60)
            pnlImportarExcel.BringToFront()
            pnlImportarExcel.Visible = True
        Else
            pnlImportarExcel.Visible = False
        End If
    End Sub

#End Region

End Class
