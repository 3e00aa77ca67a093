' Handles the listing tab of the SIPS form. It checks that a filter is set before starting
' background loads, pages through loaded results and picks an import file. It also exports
' subscribers, with last-year consumption totals, to Excel. Each launch handler uses a visible
' loading panel as a busy flag, creates a fresh BackgroundWorker, starts it and then locks the
' transfer tab. The export routines load every page into toddoV1 and total active energy per
' period P1–P6 for each Abonado, reporting progress as they go. They then write one header row of
' property names and one row per subscriber into a timestamped .xlsx file.
Imports C1.Win.C1TrueDBGrid
Imports ht4n
Imports C1.C1Excel
Imports System.IO
Imports System.ComponentModel

Partial Public Class SIPS
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds an array holding the values of the properties listed by GetProperties, in the same
    ''' order, so index i pairs with Props(i); an empty Props list gives a zero-length array.
    ''' </summary>
    Public Function GetPropertiesValues() As Object()
        Dim Props() = GetProperties()
        Dim i As Integer
        ReDim GetPropertiesValues(Props.Length - 1)

        For i = 0 To Props.Length - 1
            ' Each value is read by name from the runtime type of this instance.
            GetPropertiesValues(i) = Me.GetType().GetProperty(Props(i).Name).GetValue(Me, Nothing)
        Next

    End Function

    Private Sub BuscarV1_Click(sender As Object, e As EventArgs) Handles BuscarV1.Click

        Try
            ' A visible loading panel means a load is already running, so repeated clicks are
            ' ignored until it is hidden.
            If pnlCargandoV1.Visible = True Then
                Exit Sub
            End If

            ' A box still showing its placeholder text counts as empty; the search proceeds only
            ' when at least one of the five boxes has real input.
            If (txtDisV1.Text = "" Or txtDisV1.Text = "Distribuidora...") And (txtTarifaV1.Text = "" Or txtTarifaV1.Text = "Tarifa...") And (txtFiltroCPV1.Text = "" Or txtFiltroCPV1.Text = "CP...") And (txtFiltroCUPSV1.Text = "" Or txtFiltroCUPSV1.Text = "CUPS...") And (txtFiltroNombreV1.Text = "" Or txtFiltroNombreV1.Text = "Nombre...") Then
                MessageBox.Show("Debe seleccionar por los menos uno de los siguientes filtros:" + vbCrLf + " Distribuidora, código postal, tarifa o nombre", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If


            ' A new worker is created for every search, and progress and cancellation are enabled
            ' before it starts, because ReportProgress throws when progress reporting is off.
            CargarGridBGV1 = New System.ComponentModel.BackgroundWorker
            CargarGridBGV1.WorkerSupportsCancellation = True
            CargarGridBGV1.WorkerReportsProgress = True
            pnlCargandoV1.Visible = True
            CargarGridBGV1.RunWorkerAsync()

            bloquearTabTraspasoV1(True)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub btnSiguienteV1_Click(sender As Object, e As EventArgs) Handles btnSiguienteV1.Click
        ' paginaMostradaV1 is zero-based; with 3 pages the last index is 2, and since 2 + 1 < 3 is
        ' false, Next does nothing there.
        If paginaMostradaV1 + 1 < toddoV1.Paginas.Count Then
            paginaMostradaV1 += 1
            cargarPaginaV1(toddoV1, paginaMostradaV1, False)

            ' The label shows the one-based page, so index 1 of 3 reads "Página 2 de 3".
            lblPaginaV1.Text = "Página " & paginaMostradaV1 + 1 & " de " & toddoV1.Paginas.Count

        End If
    End Sub

    Private Sub btnAnteriorV1_Click(sender As Object, e As EventArgs) Handles btnAnteriorV1.Click
        ' Paging back stops at index 0.
        If paginaMostradaV1 > 0 Then
            paginaMostradaV1 -= 1
            cargarPaginaV1(toddoV1, paginaMostradaV1, False)

            lblPaginaV1.Text = "Página " & paginaMostradaV1 + 1 & " de " & toddoV1.Paginas.Count
        End If
    End Sub

    Private Sub btnFicheroImportarV1_Click(sender As Object, e As EventArgs) Handles btnFicheroImportarV1.Click
        Try
            ' The dialog result is not checked, so the text box takes whatever FileName holds
            ' after the dialog closes.
            OpenFile.ShowDialog()
            txtFicheroImportarV1.Text = OpenFile.FileName

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    Private Sub btnExportarConsumosV1_Click(sender As Object, e As EventArgs) Handles btnExportarConsumosV1.Click
        ' Exporting runs only when conTotalV1 is positive; the export then runs on the UI thread
        ' after the panel is hidden.
        If conTotalV1 > 0 Then
            If MessageBox.Show("¿Desea exportar los consumos de los Cups mostrados a Excel?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                pnlExportarV1.Visible = False
                ExportarConsumosExcelV1()
            End If
        End If
    End Sub

    Private Sub btnListadoProvincias_Click(sender As Object, e As EventArgs) Handles btnListadoProv.Click

        Try
            ' The province listing uses its own loading panel as its busy flag, separate from the
            ' search's.
            If pnlCargandoListado.Visible = True Then
                Exit Sub
            End If

            If (txtDisV1.Text = "" Or txtDisV1.Text = "Distribuidora...") And (txtTarifaV1.Text = "" Or txtTarifaV1.Text = "Tarifa...") And (txtFiltroCPV1.Text = "" Or txtFiltroCPV1.Text = "CP...") And (txtFiltroCUPSV1.Text = "" Or txtFiltroCUPSV1.Text = "CUPS...") And (txtFiltroNombreV1.Text = "" Or txtFiltroNombreV1.Text = "Nombre...") Then
                MessageBox.Show("Debe seleccionar por los menos uno de los siguientes filtros:" + vbCrLf + " Distribuidora, código postal, tarifa o nombre", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            ListaProvinciasBG = New System.ComponentModel.BackgroundWorker
            ListaProvinciasBG.WorkerSupportsCancellation = True
            ListaProvinciasBG.WorkerReportsProgress = True
            pnlCargandoListado.Visible = True
            ListaProvinciasBG.RunWorkerAsync()

            bloquearTabTraspasoV1(True)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub ExportarInfoExcelListadoProvincias()
        Try
            ' All pages are loaded first so that toddoV1.Paginas holds every subscriber, not only
            ' the page on screen.
            cargarTodasPaginasV1()
            ' i counts processed subscribers from 1 and is passed as the progress value, so it is
            ' a running count rather than a percentage.
            Dim i = 1

            For Each pag As Pagina In toddoV1.Paginas
                For Each Abo As Abonado In pag.Abonados

                    Dim cons As Consumos
                    Dim consOrdenado As Consumos

                    cons = getConsumos(Abo.CUPS)
                    consOrdenado = ordenaConsumos(cons.lecturas)

                    Dim numMesesEncontrados As Integer = 0
                    Dim consumoP1, consumoP2, consumoP3, consumoP4, consumoP5, consumoP6 As Double
                    consumoP1 = 0
                    consumoP2 = 0
                    consumoP3 = 0
                    consumoP4 = 0
                    consumoP5 = 0
                    consumoP6 = 0
                    Dim aux2 As DateTime
                    For Each lec As Lectura In consOrdenado.lecturas

                        ' Readings whose fechaFin does not parse are skipped; only those ending
                        ' within the last year are summed, so one ending 11 months ago counts and
                        ' one ending 13 months ago does not.
                        If DateTime.TryParse(lec.fechaFin, aux2) Then
                            If aux2 >= Now.AddYears(-1) Then
                                numMesesEncontrados += 1
                                ' An empty activa value adds 0; a value of "120" adds 120 through
                                ' implicit conversion.
                                consumoP1 += IIf(lec.activa1.ToString <> "", lec.activa1, 0)
                                consumoP2 += IIf(lec.activa2.ToString <> "", lec.activa2, 0)
                                consumoP3 += IIf(lec.activa3.ToString <> "", lec.activa3, 0)
                                consumoP4 += IIf(lec.activa4.ToString <> "", lec.activa4, 0)
                                consumoP5 += IIf(lec.activa5.ToString <> "", lec.activa5, 0)
                                consumoP6 += IIf(lec.activa6.ToString <> "", lec.activa6, 0)

                            End If
                        End If
                    Next
                    ' The yearly totals are stored on the subscriber before the rows are written,
                    ' so each Abonado carries them into its exported values.
                    Abo.consumoP1 = consumoP1
                    Abo.consumoP2 = consumoP2
                    Abo.consumoP3 = consumoP3
                    Abo.consumoP4 = consumoP4
                    Abo.consumoP5 = consumoP5
                    Abo.consumoP6 = consumoP6
                    ListaProvinciasBG.ReportProgress(i)
                    i = i + 1
                    ' On cancellation the method returns at once, and no workbook is written.
                    If ListaProvinciasBG.CancellationPending Then Exit Sub

                Next

            Next


            Dim nombreFichero As String
            Dim book As New C1XLBook()
            ' Excel 2007 mode matches the .xlsx extension used for the saved file.
            book.CompatibilityMode = CompatibilityMode.Excel2007
            Dim estilo As New XLStyle(book)
            estilo.AlignHorz = XLAlignHorzEnum.Center
            estilo.Font = New Drawing.Font("Arial", 12)
            book.Sheets(0).Rows(0).Style = estilo

            Dim estilo2 As New XLStyle(book)
            estilo2.AlignHorz = XLAlignHorzEnum.Center
            estilo2.Format = "dd/MM/yyyy"

            ' Column headers come from the first subscriber of the displayed page and must line up
            ' with the order GetPropertiesValues returns. An empty page makes First throw, which
            ' the Catch shows as a message.
            Dim props() As Reflection.PropertyInfo = toddoV1.Paginas.Item(paginaMostradaV1).Abonados.First.GetProperties
            For column = 0 To props.GetUpperBound(0)
                book.Sheets(0).Item(0, column).Value = props(column).Name
                ' Date-typed columns get the dd/MM/yyyy format across the whole column.
                If props(column).PropertyType Is GetType(Date) Then
                    book.Sheets(0).Columns(column).Style = estilo2
                End If

            Next
            ' fila is incremented before each write, so data starts at row 1, under the header
            ' row.
            Dim fila As Integer = 0
            For Each pagina As Pagina In toddoV1.Paginas
                For Each Abonado As Abonado In pagina.Abonados
                    fila += 1
                    Dim dataAb() = Abonado.GetPropertiesValues
                    For column = 0 To dataAb.GetUpperBound(0)
                        book.Sheets(0).Item(fila, column).Value = dataAb(column)
                    Next
                Next
            Next


            nombreFichero = "SIPS - " & provincia

            If Not Directory.Exists(Datos.AppPath(True) & "ExportacionesListadoTarifa") Then
                Directory.CreateDirectory(Datos.AppPath(True) & "ExportacionesListadoTarifa")
            End If

            ' No separator follows the name, so for year Y, day 45 and time 14:32:10 the file
            ' becomes "SIPS - <provincia>Y_45_143210.xlsx".
            Dim filePath As String = Path.Combine(Datos.AppPath(True) & "ExportacionesListadoTarifa", String.Format("{0}{1}_{2}_{3:HHmmss}.xlsx", nombreFichero, Date.Now.Year, Date.Now.DayOfYear, Date.Now))

            book.Save(filePath)

            ' Opens the saved workbook with the application associated with .xlsx files.
            Process.Start(filePath)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Follows the same steps as the province export, but reports through ListaMunicipiosBG, names
    ''' the file from CP_desde and does not open the result.
    ''' </summary>
    Private Sub ExportarInfoExcelListadoMunicipios()

        Try
            cargarTodasPaginasV1()
            Dim i = 1

            For Each pag As Pagina In toddoV1.Paginas
                For Each Abo As Abonado In pag.Abonados

                    Dim cons As Consumos
                    Dim consOrdenado As Consumos

                    cons = getConsumos(Abo.CUPS)
                    consOrdenado = ordenaConsumos(cons.lecturas)

                    Dim numMesesEncontrados As Integer = 0
                    Dim consumoP1, consumoP2, consumoP3, consumoP4, consumoP5, consumoP6 As Double
                    consumoP1 = 0
                    consumoP2 = 0
                    consumoP3 = 0
                    consumoP4 = 0
                    consumoP5 = 0
                    consumoP6 = 0
                    Dim aux2 As DateTime
                    For Each lec As Lectura In consOrdenado.lecturas

                        If DateTime.TryParse(lec.fechaFin, aux2) Then
                            If aux2 >= Now.AddYears(-1) Then
                                numMesesEncontrados += 1
                                consumoP1 += IIf(lec.activa1.ToString <> "", lec.activa1, 0)
                                consumoP2 += IIf(lec.activa2.ToString <> "", lec.activa2, 0)
                                consumoP3 += IIf(lec.activa3.ToString <> "", lec.activa3, 0)
                                consumoP4 += IIf(lec.activa4.ToString <> "", lec.activa4, 0)
                                consumoP5 += IIf(lec.activa5.ToString <> "", lec.activa5, 0)
                                consumoP6 += IIf(lec.activa6.ToString <> "", lec.activa6, 0)

                            End If
                        End If
                    Next
                    Abo.consumoP1 = consumoP1
                    Abo.consumoP2 = consumoP2
                    Abo.consumoP3 = consumoP3
                    Abo.consumoP4 = consumoP4
                    Abo.consumoP5 = consumoP5
                    Abo.consumoP6 = consumoP6
                    ' Progress and cancellation here belong to the municipality worker, which must
                    ' have progress reporting enabled before this call.
                    ListaMunicipiosBG.ReportProgress(i)
                    i = i + 1
                    If ListaMunicipiosBG.CancellationPending Then Exit Sub

                Next

            Next


            Dim nombreFichero As String
            Dim book As New C1XLBook()
            book.CompatibilityMode = CompatibilityMode.Excel2007
            Dim estilo As New XLStyle(book)
            estilo.AlignHorz = XLAlignHorzEnum.Center
            estilo.Font = New Drawing.Font("Arial", 12)
            book.Sheets(0).Rows(0).Style = estilo

            Dim estilo2 As New XLStyle(book)
            estilo2.AlignHorz = XLAlignHorzEnum.Center
            estilo2.Format = "dd/MM/yyyy"

            Dim props() As Reflection.PropertyInfo = toddoV1.Paginas.Item(paginaMostradaV1).Abonados.First.GetProperties
            For column = 0 To props.GetUpperBound(0)
                book.Sheets(0).Item(0, column).Value = props(column).Name
                If props(column).PropertyType Is GetType(Date) Then
                    book.Sheets(0).Columns(column).Style = estilo2
                End If

            Next
            Dim fila As Integer = 0
            For Each pagina As Pagina In toddoV1.Paginas
                For Each Abonado As Abonado In pagina.Abonados
                    fila += 1
                    Dim dataAb() = Abonado.GetPropertiesValues
                    For column = 0 To dataAb.GetUpperBound(0)
                        book.Sheets(0).Item(fila, column).Value = dataAb(column)
                    Next
                Next
            Next


            ' The file name is built from CP_desde instead of the province.
            nombreFichero = "SIPS - " & CP_desde

            If Not Directory.Exists(Datos.AppPath(True) & "ExportacionesListadoTarifa") Then
                Directory.CreateDirectory(Datos.AppPath(True) & "ExportacionesListadoTarifa")
            End If

            Dim filePath As String = Path.Combine(Datos.AppPath(True) & "ExportacionesListadoTarifa", String.Format("{0}{1}_{2}_{3:HHmmss}.xlsx", nombreFichero, Date.Now.Year, Date.Now.DayOfYear, Date.Now))

            ' The workbook is saved but not opened afterwards.
            book.Save(filePath)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub
End Class
