Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports C1.C1Excel

Partial Public Class SIPS
    Inherits System.Windows.Forms.Form

#Region "Búsqueda"
    ''' <summary>
    ''' Each click builds a fresh BackgroundWorker. Because CargarGridBG carries Handles clauses,
    ''' assigning the new instance moves the ProgressChanged and RunWorkerCompleted handlers below
    ''' onto it.
    ''' </summary>
    Private Sub Buscar_Click(sender As Object, e As EventArgs) Handles Buscar.Click
        Try
            ' The visible loading panel is the busy flag, as on the LOPD tab.
            If pnlCargando.Visible = True Then
                Exit Sub
            End If
            CargarGridBG = New System.ComponentModel.BackgroundWorker
            CargarGridBG.WorkerSupportsCancellation = True
            CargarGridBG.WorkerReportsProgress = True
            ' The panel is shown before the worker starts, so a second click during the run
            ' already finds it visible and leaves.
            pnlCargando.Visible = True
            CargarGridBG.RunWorkerAsync()
            ' The tab is locked with True here. The completed handler releases it with False on
            ' every path that does not throw.
            bloquearTabTraspaso(True)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' BackgroundWorker raises this on the UI thread, so the panel and label can be touched
    ''' directly. UserState carries the status text the worker reports.
    ''' </summary>
    Private Sub CargarGridBG_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles CargarGridBG.ProgressChanged
        pnlCargando.Visible = True
        lblEstado.Text = e.UserState
    End Sub

    ''' <summary>
    ''' Resets to page 0 so a new search always opens on its first page, whatever page the previous
    ''' one was left on.
    ''' </summary>
    Private Sub CargarGridBG_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles CargarGridBG.RunWorkerCompleted
        Try
            pnlCargando.Visible = False
            paginaMostrada = 0
            ' A cancelled run loads nothing but still falls through to unlock the tab.
            If Not e.Cancelled Then
                ' OrElse stops before Paginas(0) is read when there are no pages. An empty first
                ' page counts as no results: the grid is unbound and the tab is unlocked before
                ' the early exit.
                If toddo.Paginas Is Nothing OrElse toddo.Paginas(0).Abonados.Count = 0 Then
                    lblTotal.Text = "0 coincidencias"
                    lblPagina.Text = "Página 0 de 0"
                    gridDatos.SetDataBinding(Nothing, "", True)
                    bloquearTabTraspaso(False)
                    MessageBox.Show("No se han encontrado coincidencias", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Exit Sub
                End If
                cargarPagina(toddo, CInt(paginaMostrada), False)
                ' Pages are counted from 0 internally but shown from 1. With paginaMostrada 0 and
                ' three pages the label reads "Página 1 de 3".
                lblPagina.Text = "Página " & paginaMostrada + 1 & " de " & toddo.Paginas.Count
                lblTotal.Text = conTotal & " coincidencias"
                lblTotal.Visible = True
            End If
            bloquearTabTraspaso(False)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub CargarGridBGV1_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles CargarGridBGV1.ProgressChanged
        ' The province and municipality listings run the LOPD search on their own worker; their panel shows it.
        If InvokeRequired Then Exit Sub
        ' Same flow as the LOPD search above, but on the V1 panel, labels, grid and page counter.
        pnlCargandoV1.Visible = True
        lblEstadoV1.Text = e.UserState
    End Sub

    ''' <summary>
    ''' Mirrors CargarGridBG_RunWorkerCompleted for the V1 grid, including the empty-result message
    ''' and the unlock on every non-throwing path.
    ''' </summary>
    Private Sub CargarGridBGV1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles CargarGridBGV1.RunWorkerCompleted
        Try
            pnlCargandoV1.Visible = False
            paginaMostradaV1 = 0
            If Not e.Cancelled Then
                If toddoV1.Paginas Is Nothing OrElse toddoV1.Paginas(0).Abonados.Count = 0 Then
                    lblTotalV1.Text = "0 coincidencias"
                    lblPaginaV1.Text = "Página 0 de 0"
                    gridDatosV1.SetDataBinding(Nothing, "", True)
                    bloquearTabTraspasoV1(False)
                    MessageBox.Show("No se han encontrado coincidencias", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Exit Sub
                End If
                cargarPaginaV1(toddoV1, CInt(paginaMostradaV1), False)
                lblPaginaV1.Text = "Página " & paginaMostradaV1 + 1 & " de " & toddoV1.Paginas.Count
                lblTotalV1.Text = conTotalV1 & " coincidencias"
                lblTotalV1.Visible = True
            End If
            bloquearTabTraspasoV1(False)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' The municipality listing reports to the same shared listing panel as the province listing.
    ''' </summary>
    Private Sub ListaMunicipiosBG_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles ListaMunicipiosBG.ProgressChanged
        pnlCargandoListado.Visible = True
        ' The listing reports texts; the export it runs reports a count of exported points.
        lblEstadoListado.Text = If(TypeOf e.UserState Is String, e.UserState, e.ProgressPercentage & " registros exportados")
    End Sub

    ''' <summary>
    ''' When UserState is Nothing, TypeOf ... Is String is False, so the count branch is used. A
    ''' report of 250 with no text shows "250 registros exportados".
    ''' </summary>
    Private Sub ListaProvinciasBG_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles ListaProvinciasBG.ProgressChanged
        pnlCargandoListado.Visible = True
        lblEstadoListado.Text = If(TypeOf e.UserState Is String, e.UserState, e.ProgressPercentage & " registros exportados")
    End Sub

    ''' <summary>
    ''' The province listing loads its results into the V1 grid. Unlike the V1 search, an empty or
    ''' cancelled result shows no message and leaves the grid as it was. Only the page counter is
    ''' reset and the tab unlocked.
    ''' </summary>
    Private Sub ListaProvinciasBG_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles ListaProvinciasBG.RunWorkerCompleted
        Try
            pnlCargandoListado.Visible = False
            paginaMostradaV1 = 0
            If Not e.Cancelled AndAlso toddoV1.Paginas IsNot Nothing AndAlso toddoV1.Paginas(0).Abonados.Count > 0 Then
                cargarPaginaV1(toddoV1, CInt(paginaMostradaV1), False)
                lblPaginaV1.Text = "Página " & paginaMostradaV1 + 1 & " de " & toddoV1.Paginas.Count
                lblTotalV1.Text = conTotalV1 & " coincidencias"
                lblTotalV1.Visible = True
            End If
            bloquearTabTraspasoV1(False)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' CancelAsync only sets CancellationPending on a running listing. The worker stops when its
    ''' own code checks that flag, and e.Cancelled is True only if it marks the run as cancelled.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If ListaProvinciasBG.IsBusy Then ListaProvinciasBG.CancelAsync()
        If ListaMunicipiosBG.IsBusy Then ListaMunicipiosBG.CancelAsync()
    End Sub

    Private Sub btnCerrarImportarV1_Click(sender As Object, e As EventArgs) Handles btnCerrarImportarV1.Click
        pnlImportarExcelV1.Visible = False
    End Sub

    ''' <summary>
    ''' Shows the detail panel for the double-clicked row. The row's Bookmark indexes the abonados
    ''' of the page currently shown, so the grid's row order has to match that page's list order.
    ''' </summary>
    Private Sub gridDatos_DoubleClick(sender As Object, e As EventArgs) Handles gridDatos.DoubleClick
        Try
            If gridDatos.DataSource Is Nothing OrElse toddo.Paginas(paginaMostrada).Abonados.Count = 0 Then Exit Sub
            Dim abo As Abonado = toddo.Paginas(paginaMostrada).Abonados(gridDatos.Bookmark)
            txtCUPSDet.Text = abo.CUPS
            txtDistribuidora.Text = abo.nombreEmpresaDistribuidora
            txtTarifa.Text = abo.codigoTarifaATREnVigor
            txtTension.Text = abo.codigoTensionV
            txtAltaInst.Text = abo.fechaAltaSuministro
            txtAltaContrato.Text = abo.fechaUltimoMovimientoContrato
            txtUltLec.Text = abo.fechaUltimaLectura
            txtDireccionSum.Text = abo.direccionSuministro
            txtPoblacionSum.Text = abo.municipioPS
            txtProvinciaSum.Text = abo.codigoProvinciaPS
            ' Consumptions are fetched by the row's CUPS and passed through ordenaConsumos before
            ' binding, so the grid shows them in that order.
            gridConsumos1.SetDataBinding(ordenaConsumos(getConsumos(abo.CUPS).lecturas).lecturas, "", True)
            pnlDetalle1.BringToFront()
            pnlDetalle1.Visible = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same detail view as on the first tab, but it also fills the holder fields: name, address,
    ''' town, province and NIF.
    ''' </summary>
    Private Sub gridDatosV1_DoubleClick(sender As Object, e As EventArgs) Handles gridDatosV1.DoubleClick
        Try
            If gridDatosV1.DataSource Is Nothing OrElse toddoV1.Paginas(paginaMostradaV1).Abonados.Count = 0 Then Exit Sub
            Dim abo As Abonado = toddoV1.Paginas(paginaMostradaV1).Abonados(gridDatosV1.Bookmark)
            txtCUPSDetV1.Text = abo.CUPS
            txtDistribuidoraV1.Text = abo.nombreEmpresaDistribuidora
            txtTarV1.Text = abo.codigoTarifaATREnVigor
            txtTensionV1.Text = abo.codigoTensionV
            txtAltaInstV1.Text = abo.fechaAltaSuministro
            txtAltaContratoV1.Text = abo.fechaUltimoMovimientoContrato
            txtUltLecV1.Text = abo.fechaUltimaLectura
            txtDireccionSumV1.Text = abo.direccionSuministro
            txtPoblacionSumV1.Text = abo.municipioPS
            txtProvinciaSumV1.Text = abo.codigoProvinciaPS
            txtNombre.Text = abo.nombreTitular
            txtDireccion.Text = abo.direccionTitular
            txtPoblacion.Text = abo.ciudadTitular
            txtProvincia.Text = abo.provinciaTitular
            txtDNI.Text = abo.nifTitular
            gridConsumos1V1.SetDataBinding(ordenaConsumos(getConsumos(abo.CUPS).lecturas).lecturas, "", True)
            pnlDetalle1V1.BringToFront()
            pnlDetalle1V1.Visible = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Placeholder of an empty filter box ("CP...", "CUPS..." or "Ciudad..."), gray while shown.
    ''' </summary>
    Private Function marcadorFiltro(ByVal txt As TextBox) As String
        ' Only the two CP boxes and the two CUPS boxes are matched here. Every other box passed
        ' in, the Ciudad pair, gets "Ciudad...".
        If txt Is txtFiltroCP Or txt Is txtFiltroCPV1 Then Return "CP..."
        If txt Is txtFiltroCUPS Or txt Is txtFiltroCUPSV1 Then Return "CUPS..."
        Return "Ciudad..."
    End Function

    ''' <summary>
    ''' One handler serves all six filter boxes. The text is cleared only when it equals the
    ''' placeholder, so a filter the user typed survives refocusing. A filter typed as exactly
    ''' "CP..." would also be cleared.
    ''' </summary>
    Private Sub txtFiltro_GotFocus(sender As Object, e As EventArgs) Handles txtFiltroCP.GotFocus, txtFiltroCPV1.GotFocus, txtFiltroCUPS.GotFocus, txtFiltroCUPSV1.GotFocus, txtFiltroCiudad.GotFocus, txtFiltroCiudadV1.GotFocus
        Dim txt As TextBox = sender
        If txt.Text = marcadorFiltro(txt) Then
            txt.Text = ""
            txt.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' The placeholder comes back in gray only when the box is left empty. A box holding only
    ''' spaces keeps them.
    ''' </summary>
    Private Sub txtFiltro_LostFocus(sender As Object, e As EventArgs) Handles txtFiltroCP.LostFocus, txtFiltroCPV1.LostFocus, txtFiltroCUPS.LostFocus, txtFiltroCUPSV1.LostFocus, txtFiltroCiudad.LostFocus, txtFiltroCiudadV1.LostFocus
        Dim txt As TextBox = sender
        If txt.Text = "" Then
            txt.Text = marcadorFiltro(txt)
            txt.ForeColor = Color.Gray
        End If
    End Sub
#End Region

#Region "Revisión"
    Private Sub cmbRevDis_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRevDis.SelectedIndexChanged
        ' The typed distributor box mirrors whatever the combo shows after each selection.
        txtRevDis.Text = cmbRevDis.Text
    End Sub

    Private Sub cmbRevTarifa_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRevTarifa.SelectedIndexChanged
        ' The selected tariff text is kept in tarifaRev for the review filters.
        tarifaRev = cmbRevTarifa.Text
    End Sub

    Private Sub btnLimpiarFiltrosRev_Click(sender As Object, e As EventArgs) Handles btnLimpiarFiltrosRev.Click
        limpiarFiltrosRev()
    End Sub

    ''' <summary>
    ''' Handling dtpAlta.ValueChanged as well keeps fechaAlta in step when the date changes while
    ''' the box is ticked.
    ''' </summary>
    Private Sub chkAlta_CheckedChanged(sender As Object, e As EventArgs) Handles chkAlta.CheckedChanged, dtpAlta.ValueChanged
        ' cargarRevision keeps the abonados whose fechaAltaComer is after this date (yyyyMMdd), or all when empty.
        dtpAlta.Enabled = chkAlta.Checked
        fechaAlta = If(chkAlta.Checked, dtpAlta.Value.ToString("yyyyMMdd"), "")
    End Sub

    Private Sub btnDuplicados_Click(sender As Object, e As EventArgs) Handles btnDuplicados.Click
        ' Location is relative to the panel's parent. The panel is brought to the front so no
        ' other panel covers it.
        txtDuplicados.Text = Duplicados
        pnlDuplicados.Location = New Point(265, 60)
        pnlDuplicados.BringToFront()
        pnlDuplicados.Visible = True
    End Sub

    Private Sub btnCerrarDuplicados_Click(sender As Object, e As EventArgs) Handles btnCerrarDuplicados.Click
        pnlDuplicados.Visible = False
    End Sub

    Private Sub btnExportarRev_Click(sender As Object, e As EventArgs) Handles btnExportarRev.Click
        ' The same button both opens and closes the export panel.
        If Not pnlExportarRev.Visible Then
            pnlExportarRev.Visible = True
            pnlExportarRev.BringToFront()
        Else
            pnlExportarRev.Visible = False
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        pnlExportarRev.Visible = False
    End Sub

    Private Sub btnExportarRevExcel_Click(sender As Object, e As EventArgs) Handles btnExportarRevExcel.Click
        ' Each format passes a one-entry filter. The dialog then adds that entry's extension, and
        ' exportarRevision picks the writer by the extension of the chosen name.
        exportarRevisionA("Excel|*.xlsx")
    End Sub

    Private Sub btnExportarRevHTML_Click(sender As Object, e As EventArgs) Handles btnExportarRevHTML.Click
        exportarRevisionA("HTML|*.html")
    End Sub

    Private Sub btnExportarPDF_Click(sender As Object, e As EventArgs) Handles btnExportarPDF.Click
        exportarRevisionA("PDF|*.pdf")
    End Sub

    ''' <summary>
    ''' Asks where to save the review shown in gridRevision and writes it in the format of the filter.
    ''' </summary>
    Private Sub exportarRevisionA(ByVal filtro As String)
        Try
            If todoRev.Paginas Is Nothing OrElse todoRev.Paginas(0).Abonados.Count = 0 Then
                MessageBox.Show("No hay información que exportar", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            save.Filter = filtro
            save.FileName = "Revision SIPS"
            If save.ShowDialog() <> DialogResult.OK Then Exit Sub
            ' The panel is hidden before writing. If writing throws, the Catch reports the error
            ' and the panel stays closed.
            pnlExportarRev.Visible = False
            exportarRevision(save.FileName)
            MessageBox.Show("Proceso completado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' These names are both the headers and the AbonadoRev property names that exportarRevision
    ''' reads by reflection. A name with no matching property makes GetProperty return Nothing and
    ''' the export throw. Their order must also match the twelve widths of the PDF layout.
    ''' </summary>
    Private ReadOnly columnasRevision() As String = {"CUPS", "Origen", "nombreEmpresaDistribuidora", "municipioPS", "codigoProvinciaPS", "codigoTarifaATREnVigor",
        "potenciasContratadasEnWP1", "potenciasContratadasEnWP2", "potenciasContratadasEnWP3", "potenciasContratadasEnWP4", "potenciasContratadasEnWP5", "potenciasContratadasEnWP6"}

    ''' <summary>
    ''' True where the Energía row differs from SIPS in that column (the cells gridRevision paints Tomato).
    ''' </summary>
    Private Function distintoRevision(ByVal abo As AbonadoRev, ByVal columna As String) As Boolean
        ' Only four columns can be flagged. CUPS, Origen and the six powers are never marked.
        Select Case columna
            Case "nombreEmpresaDistribuidora" : Return abo.distintoDistri
            Case "municipioPS" : Return abo.distintoCiudad
            Case "codigoProvinciaPS" : Return abo.distintoProvincia
            Case "codigoTarifaATREnVigor" : Return abo.distintoTarifa
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Writes the review (one line per SIPS or Energía entry) to an .xlsx, .html or .pdf file, by extension.
    ''' </summary>
    Private Sub exportarRevision(ByVal ruta As String)
        ' Only the first page's entries are written.
        Dim fichas As List(Of AbonadoRev) = todoRev.Paginas(0).Abonados
        ' Reads column c of an entry by property name. A property holding Nothing becomes ""
        ' before ToString, so empty values never throw.
        Dim valor = Function(abo As AbonadoRev, c As Integer) If(GetType(AbonadoRev).GetProperty(columnasRevision(c)).GetValue(abo, Nothing), "").ToString
        ' ToLower lets ".XLSX" or ".HTML" match. Any other extension, not only .pdf, falls to the
        ' PDF branch.
        Select Case Path.GetExtension(ruta).ToLower
            Case ".xlsx"
                Dim book As New C1XLBook
                book.CompatibilityMode = CompatibilityMode.Excel2007
                ' Headers go in row 0, so entry f lands in row f + 1 of the first sheet. The loops
                ' fill one column at a time.
                For c As Integer = 0 To columnasRevision.Length - 1
                    book.Sheets(0)(0, c).Value = columnasRevision(c)
                    For f As Integer = 0 To fichas.Count - 1
                        book.Sheets(0)(f + 1, c).Value = valor(fichas(f), c)
                    Next
                Next
                book.Save(ruta)
            Case ".html", ".htm"
                ' The header cells sit in the row opened here. Each entry closes the previous row
                ' with </tr><tr>, and the final </tr> closes the last one.
                Dim html As New StringBuilder("<html><head><meta charset=""utf-8""><title>Revisión SIPS</title></head><body><table border=""1""><tr>")
                For Each columna As String In columnasRevision
                    html.Append("<th>" & Net.WebUtility.HtmlEncode(columna) & "</th>")
                Next
                For Each abo As AbonadoRev In fichas
                    html.Append("</tr><tr>")
                    For c As Integer = 0 To columnasRevision.Length - 1
                        ' Cells that distintoRevision flags get a tomato background, the same
                        ' marking gridRevision uses.
                        html.Append(If(distintoRevision(abo, columnasRevision(c)), "<td style=""background:tomato"">", "<td>") & Net.WebUtility.HtmlEncode(valor(abo, c)) & "</td>")
                    Next
                Next
                ' The meta charset and the UTF-8 encoding agree, so accented text such as
                ' "Revisión" survives.
                File.WriteAllText(ruta, html.Append("</tr></table></body></html>").ToString, Encoding.UTF8)
            Case Else
                Dim lineas As New List(Of String)
                ' One width per column, in columnasRevision order. Widths sum to 155, plus 11
                ' separating spaces, for 166 characters a line: at 6-point Courier (3.6 points
                ' each) that is about 598 points, starting 20 points in on the 842-wide page.
                Dim anchos() As Integer = {22, 8, 30, 22, 16, 9, 8, 8, 8, 8, 8, 8}
                ' The power headers drop "potenciasContratadasEnW", so "potenciasContratadasEnWP1"
                ' prints as "P1". Every header is cut or padded to its column width.
                lineas.Add(String.Join(" ", columnasRevision.Select(Function(col, c) Strings.Left(col.Replace("potenciasContratadasEnW", ""), anchos(c)).PadRight(anchos(c)))))
                For Each abo As AbonadoRev In fichas
                    ' Values longer than their width are cut, so a CUPS over 22 characters loses
                    ' its tail.
                    lineas.Add(String.Join(" ", anchos.Select(Function(ancho, c) Strings.Left(valor(abo, c), ancho).PadRight(ancho))))
                Next
                escribirPdf(ruta, "Revisión de cambios en clientes", lineas)
        End Select
    End Sub

    ''' <summary>
    ''' Writes lines of text as a plain PDF 1.4 file: A4 landscape pages of 64 lines in 6-point Courier.
    ''' </summary>
    Private Shared Sub escribirPdf(ByVal ruta As String, ByVal titulo As String, ByVal lineas As List(Of String))
        ' Lengths and bytes both use Latin-1, so each character is one byte and the stream lengths
        ' and xref offsets match what is written.
        Dim latin1 As Encoding = Encoding.GetEncoding("iso-8859-1")
        ' Backslashes are doubled first, so the backslashes added before parentheses are not
        ' doubled again.
        Dim texto = Function(s As String) "(" & s.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)") & ")"
        ' 130 lines give Ceiling(2.03) = 3 pages. No lines still give one page carrying only the
        ' title.
        Dim paginas As Integer = Math.Max(1, CInt(Math.Ceiling(lineas.Count / 64)))
        Dim objetos As New List(Of String)
        objetos.Add("<< /Type /Catalog /Pages 2 0 R >>")
        ' Objects are numbered in the order added: 1 catalog, 2 page tree, 3 font, then page p as
        ' 4 + 2p and its content as 5 + 2p. For page index 1 that is objects 6 and 7.
        objetos.Add("<< /Type /Pages /Kids [" & String.Join(" ", Enumerable.Range(0, paginas).Select(Function(p) (4 + 2 * p) & " 0 R")) & "] /Count " & paginas & " >>")
        objetos.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Courier /Encoding /WinAnsiEncoding >>")
        For p As Integer = 0 To paginas - 1
            ' The title is drawn in 9-point type at (20, 570) with "page/total". Two T* moves then
            ' drop 16 points at 8-point leading, so the first line sits at 554 and the 64th at 554
            ' − 63·8 = 50, above the page bottom.
            Dim contenido As New StringBuilder("BT /F1 9 Tf 20 570 Td " & texto(titulo & "   " & (p + 1) & "/" & paginas) & " Tj /F1 6 Tf 8 TL T* T*")
            For Each linea As String In lineas.Skip(p * 64).Take(64)
                contenido.Append(" " & texto(linea) & " Tj T*")
            Next
            contenido.Append(" ET")
            ' MediaBox 842 × 595 points is A4 in landscape. Every page shares font object 3 as
            ' /F1.
            objetos.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 842 595] /Resources << /Font << /F1 3 0 R >> >> /Contents " & (5 + 2 * p) & " 0 R >>")
            ' /Length is the Latin-1 byte count of the content, which equals what escribir later
            ' writes for it.
            objetos.Add("<< /Length " & latin1.GetByteCount(contenido.ToString) & " >>" & vbLf & "stream" & vbLf & contenido.ToString & vbLf & "endstream")
        Next
        ' The file is built in memory so each object's byte offset can be read from Position for
        ' the xref table. The file is written only once it is complete.
        Using pdf As New MemoryStream
            Dim escribir = Sub(s As String)
                               Dim b() As Byte = latin1.GetBytes(s)
                               pdf.Write(b, 0, b.Length)
                           End Sub
            Dim posiciones As New List(Of Long)
            escribir("%PDF-1.4" & vbLf)
            For n As Integer = 0 To objetos.Count - 1
                ' The offset is taken before the "n 0 obj" header, because xref entries point at
                ' the start of each object.
                posiciones.Add(pdf.Position)
                escribir((n + 1) & " 0 obj" & vbLf & objetos(n) & vbLf & "endobj" & vbLf)
            Next
            Dim inicioXref As Long = pdf.Position
            ' Entry 0 is the free-list head, so the table holds one more entry than there are
            ' objects.
            escribir("xref" & vbLf & "0 " & (objetos.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
            For Each posicion As Long In posiciones
                ' Each entry is a 10-digit offset, a 5-digit generation and "n", followed by a
                ' space and LF: 20 bytes, as PDF cross-reference tables require.
                escribir(posicion.ToString("0000000000") & " 00000 n " & vbLf)
            Next
            ' startxref gives the byte offset where "xref" begins, and /Root points at the
            ' catalog, object 1.
            escribir("trailer" & vbLf & "<< /Size " & (objetos.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & inicioXref & vbLf & "%%EOF" & vbLf)
            File.WriteAllBytes(ruta, pdf.ToArray)
        End Using
    End Sub
#End Region

End Class
