Imports C1.Win.C1Chart

' Handlers of frmGrafica that no file held: the client list loader, the chart workers it
' starts, the search panel, the filters, zoom, nodes (also by a click on a "Separadas" chart, whose
' twins keep one time axis), export and save.
Partial Public Class frmGrafica
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The client list load runs here on a worker thread; its results are only bound to the grid
    ''' later, in RunWorkerCompleted.
    ''' </summary>
    Private Sub BGCargaAbonados_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGCargaAbonados.DoWork
        mostrarDatos()
    End Sub

    Private Sub BGCargaAbonados_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGCargaAbonados.RunWorkerCompleted
        ' Other handlers read this panel's visibility as the "still loading" flag, so hiding it is
        ' what lets searching, filtering by Enter and client navigation work.
        pnlCargandoAbonados.Visible = False
        cargarTarifas()
        ' The grid is bound only when the loader produced a view, but Filtrar runs either way.
        If dvDatos IsNot Nothing Then gridBuscar.SetDataBinding(dvDatos, "", True)
        Filtrar()
    End Sub

    Private Sub BGActivaReactiva_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGActivaReactiva.DoWork
        ' The handler re-enters itself through Invoke, so cargarDatosGraficoAct runs on the UI
        ' thread while the worker thread waits. That is needed because it reads the text boxes and
        ' rebuilds graficoAct.
        If Me.InvokeRequired Then
            Me.Invoke(New System.ComponentModel.DoWorkEventHandler(AddressOf BGActivaReactiva_DoWork), sender, e)
            Return
        End If
        Try
            cargarDatosGraficoAct()
        Catch ex As Exception
            ' The error is caught here, so the worker ends without an error and the shared
            ' RunWorkerCompleted still refreshes the total labels.
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnVer_Click(sender As Object, e As EventArgs) Handles btnVer.Click
        Try
            ' The client must be numeric before any chart is built. For example, "abc" or an empty
            ' box stops here.
            If Not IsNumeric(txtAbonado.Text) Then
                MessageBox.Show("Debe indicar un cliente", "Welnerio")
                Exit Sub
            End If
            ' OrElse short-circuits, so CDate is reached only after both texts pass IsDate. A
            ' reversed range such as 05/03 to 01/03 is rejected.
            If Not IsDate(txtDesde.Text) OrElse Not IsDate(txtHasta.Text) OrElse CDate(txtDesde.Text) > CDate(txtHasta.Text) Then
                MessageBox.Show("Revise las fechas", "Welnerio")
                Exit Sub
            End If
            ' Both ends are counted. From 01/03 to 03/03, DateDiff gives 2, so the label reads 3
            ' days.
            Dim dias As Long = DateDiff(DateInterval.Day, CDate(txtDesde.Text), CDate(txtHasta.Text)) + 1
            lblDias.Text = dias & " días mostrados"
            lblDias2.Text = lblDias.Text
            lblDias3.Text = lblDias.Text
            MostrarGraficaAct()
            MostrarGraficaComp()
            MostrarGraficaSeparada()
            btnAcercar.Enabled = True
            btnAlejar.Enabled = True
            ' "Ver completo" stays off until a zoom button leaves the scale below 1.
            btnVerCompleto.Enabled = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>The charts of the tab on show; the zoom and save buttons act on them.</summary>
    Private Function GraficosVisibles() As C1Chart()
        ' Any tab that is not the comparer or "Separadas" falls through to the general chart.
        If tabControl.SelectedTab Is tabComparador Then Return {graficoComp}
        ' Both charts are returned, so zooming moves the two of them together.
        If tabControl.SelectedTab Is tabSeparado Then Return {grafVal, grafFact}
        Return {graficoAct}
    End Function

    ''' <summary>Acercar halves the visible part of the time axis, Alejar doubles it up to all of it.</summary>
    Private Sub btnAcercar_Click(sender As Object, e As EventArgs) Handles btnAcercar.Click, btnAlejar.Click
        Dim graficos As C1Chart() = GraficosVisibles()
        ' The current scale is read from the first chart only. On "Separadas", grafFact takes
        ' grafVal's scale.
        escalaAnt = graficos(0).ChartArea.AxisX.ScrollBar.Scale
        ' For example, 0.8 becomes 0.4 with Acercar. With Alejar, 0.4 becomes 0.8, and 0.8 becomes
        ' 1.6, which is capped at 1.
        escala = If(sender Is btnAcercar, escalaAnt / 2, Math.Min(1, escalaAnt * 2))
        For Each g As C1Chart In graficos
            g.ChartArea.AxisX.ScrollBar.Scale = escala
            g.Invalidate()
        Next
        btnVerCompleto.Enabled = escala < 1
    End Sub

    Private Sub btnVerCompleto_Click(sender As Object, e As EventArgs) Handles btnVerCompleto.Click
        escala = 1
        For Each g As C1Chart In GraficosVisibles()
            g.ChartArea.AxisX.ScrollBar.Scale = escala
            g.Invalidate()
        Next
        btnVerCompleto.Enabled = False
    End Sub

    ''' <summary>Shows or hides the points of every series with their values.</summary>
    Private Sub btnNodosAct_Click(sender As Object, e As EventArgs) Handles btnNodosAct.Click, btnNodosComp.Click
        ' Any sender other than btnNodosComp means the general chart.
        Dim grafico As C1Chart = If(sender Is btnNodosComp, graficoComp, graficoAct)
        Dim series As ChartDataSeriesCollection = grafico.ChartGroups(0).ChartData.SeriesList
        If series.Count = 0 Then Exit Sub
        ' The new state is the opposite of series 0's, and every series gets that same state.
        ' Series that were out of step therefore fall back into line.
        Dim ver As Boolean = Not series(0).DataLabel.Visible
        For Each s As ChartDataSeries In series
            s.DataLabel.Visible = ver
            ' A size of 0 hides the symbols. A size of 3 matches the size the series get when the
            ' chart is loaded.
            s.SymbolStyle.Size = If(ver, 3, 0)
        Next
        grafico.Invalidate()
    End Sub

    ''' <summary>The "Separadas" tab has no "Nodos" button: a click on one of its charts shows or hides its points and values.</summary>
    Private Sub grafVal_Click(sender As Object, e As EventArgs) Handles grafVal.Click, grafFact.Click
        Try
            ' Only grafVal and grafFact are wired to this handler, so the cast always receives a
            ' chart.
            Dim grafico As C1Chart = CType(sender, C1Chart)
            Dim series As ChartDataSeriesCollection = grafico.ChartGroups(0).ChartData.SeriesList
            If series.Count = 0 Then Exit Sub
            Dim ver As Boolean = Not series(0).DataLabel.Visible
            For Each s As ChartDataSeries In series
                s.DataLabel.Visible = ver
                s.SymbolStyle.Size = If(ver, 3, 0)
            Next
            grafico.Invalidate()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>Both charts of "Separadas" show the same hours: leaving one brings the other's time axis into step with it.</summary>
    Private Sub grafVal_MouseLeave(sender As Object, e As EventArgs) Handles grafVal.MouseLeave, grafFact.MouseLeave
        Try
            Dim usado As C1Chart = CType(sender, C1Chart)
            Dim gemelo As C1Chart = If(usado Is grafVal, grafFact, grafVal)
            ' Copying the exact Min and Max means that scrolling or zooming one chart, then moving
            ' the pointer off it, shows the same hours on its twin.
            gemelo.ChartArea.AxisX.Min = usado.ChartArea.AxisX.Min
            gemelo.ChartArea.AxisX.Max = usado.ChartArea.AxisX.Max
            gemelo.Invalidate()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>Series 0 of the comparer is the validated curve and series 1 the billable one.</summary>
    Private Sub cbVal_CheckedChanged(sender As Object, e As EventArgs) Handles cbVal.CheckedChanged, cbFact.CheckedChanged
        Dim series As ChartDataSeriesCollection = graficoComp.ChartGroups(0).ChartData.SeriesList
        ' Before the comparer is loaded it has fewer than two series, and indexing series 1 would
        ' fail.
        If series.Count < 2 Then Exit Sub
        ' Both series are set from both boxes on every change, so either box's event leaves the
        ' chart matching the two boxes.
        series(0).Display = If(cbVal.Checked, SeriesDisplayEnum.Show, SeriesDisplayEnum.Hide)
        series(1).Display = If(cbFact.Checked, SeriesDisplayEnum.Show, SeriesDisplayEnum.Hide)
        graficoComp.Invalidate()
    End Sub

    ''' <summary>Switching between validated and billable curves redraws the chart on show.</summary>
    Private Sub rbVal_CheckedChanged(sender As Object, e As EventArgs) Handles rbVal.CheckedChanged
        ' Until the general chart has data, switching the curve does nothing. A radio button
        ' raises CheckedChanged both when it is checked and when it is unchecked, so this one
        ' handler also catches a switch to the other curve.
        If graficoAct.DataSource Is Nothing Then Exit Sub
        MostrarGraficaAct()
    End Sub

    Private Sub rbPot_CheckedChanged(sender As Object, e As EventArgs) Handles rbPot.CheckedChanged, rbTipo.CheckedChanged
        Try
            txtPotDesde.Visible = rbPot.Checked
            txtPotHasta.Visible = rbPot.Checked
            lbPotDesde.Visible = rbPot.Checked
            lbPotHasta.Visible = rbPot.Checked
            cmbTipoPot.Visible = rbTipo.Checked
            Filtrar()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>Digits, backspace and one decimal separator; Enter filters and loads.</summary>
    Private Sub txtPot_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPotDesde.KeyPress, txtPotHasta.KeyPress
        Try
            ' Digits and backspace pass. Every other character is either judged below or blocked.
            If IsNumeric(e.KeyChar) OrElse e.KeyChar = ChrW(Keys.Back) Then
                e.Handled = False
            ElseIf e.KeyChar = "." Or e.KeyChar = "," Then
                ' A separator is refused once the text holds either one. For example, with "12,"
                ' already typed, "." is rejected.
                e.Handled = sender.Text.ToString.Contains(".") Or sender.Text.ToString.Contains(",")
            ElseIf e.KeyChar = ChrW(Keys.Enter) Then
                e.Handled = True
                ' Enter does nothing while the client list is still loading.
                If pnlCargandoAbonados.Visible Then Exit Sub
                filtrarYCargar()
            Else
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>Digits and "/" only; Enter moves on to the end date, then to "Ver curva".</summary>
    Private Sub txtDesde_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDesde.KeyPress, txtHasta.KeyPress
        ' Code 13 is the Enter key, which only moves the focus and never reaches the text.
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            If sender Is txtDesde Then txtHasta.Focus() Else btnVer.Focus()
        ElseIf e.KeyChar <> "/" AndAlso compruebaNumero(Asc(e.KeyChar)) = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub btnBuscar_Click(sender As Object, e As EventArgs) Handles btnBuscar.Click
        ' The search panel is not opened while the client list is loading.
        If pnlCargandoAbonados.Visible Then Exit Sub
        Filtrar()
        pnlBuscar.Visible = True
        pnlBuscar.BringToFront()
    End Sub

    Private Sub btnCerrarBusqueda_Click(sender As Object, e As EventArgs) Handles btnCerrarBusqueda.Click
        pnlBuscar.Visible = False
    End Sub

    Private Sub btnBorrar_Click(sender As Object, e As EventArgs) Handles btnBorrar.Click
        txtAbonado.Text = ""
        txtNombre.Text = ""
        txtCups.Text = ""
        txtContador.Text = ""
        txtPoblacion.Text = ""
        txtPotDesde.Text = ""
        txtPotHasta.Text = ""
        ' This assumes the combo holds at least six items. A smaller index range would make this
        ' assignment throw.
        cmbTipoPot.SelectedIndex = 5
        ' The tariff combo can be empty if no tariffs were loaded, so it is reset only when it has
        ' items.
        If cmbTarifa.Items.Count > 0 Then cmbTarifa.SelectedIndex = 0
        Filtrar()
    End Sub

    Private Sub Exportar_Click(sender As Object, e As EventArgs) Handles Exportar.Click
        ' A second export is refused while one is running.
        If BGExportar IsNot Nothing AndAlso BGExportar.IsBusy Then Exit Sub
        ' Assigning a new worker to this WithEvents field rewires its Handles clauses, so the
        ' DoWork and RunWorkerCompleted handlers below run for each new instance.
        BGExportar = New System.ComponentModel.BackgroundWorker
        BGExportar.RunWorkerAsync()
    End Sub

    ''' <summary>One table per chart that holds curves, named after its tab, for exportaExcel.</summary>
    Private Sub BGExportar_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGExportar.DoWork
        Dim ds As New DataSet
        ' The two arrays run in parallel, so the chart at index i gives the table the name at
        ' index i.
        Dim graficos As C1Chart() = {graficoAct, graficoComp, grafVal, grafFact}
        Dim nombres As String() = {"General", "Comparador", "Validada", "Facturable"}
        For i As Integer = 0 To graficos.Length - 1
            ' TryCast yields Nothing for a chart that was never loaded, and that chart is skipped.
            Dim tabla As DataTable = TryCast(graficos(i).DataSource, DataTable)
            If tabla IsNot Nothing Then
                ' A DataTable can belong to only one DataSet, and the chart keeps using its own
                ' table, so a copy is added instead.
                tabla = tabla.Copy
                tabla.TableName = nombres(i)
                ds.Tables.Add(tabla)
            End If
        Next
        e.Result = ds
    End Sub

    Private Sub BGExportar_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGExportar.RunWorkerCompleted
        Try
            ' A worker failure is rethrown, so it reaches the same message box as an export
            ' failure.
            If e.Error IsNot Nothing Then Throw e.Error
            ' exportaExcel does nothing when the data set has no tables.
            exportaExcel(CType(e.Result, DataSet))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>Saves the chart of the tab on show (both charts on "Separadas") as a PNG image.</summary>
    Private Sub GuardarGrafico_Click(sender As Object, e As EventArgs) Handles GuardarGrafico.Click
        Try
            Dim origen As Control = graficoAct
            If tabControl.SelectedTab Is tabComparador Then origen = graficoComp
            ' On "Separadas" the whole tab page is captured, so the image holds both charts and
            ' anything else on the page.
            If tabControl.SelectedTab Is tabSeparado Then origen = tabSeparado
            Using dlg As New SaveFileDialog
                dlg.Filter = "Imagen PNG (*.png)|*.png"
                ' The suggested file name uses the client number that is in the box now.
                dlg.FileName = "Grafico_" & txtAbonado.Text & ".png"
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
                ' The image is captured at the control's current on-screen size.
                Using bmp As New Bitmap(origen.Width, origen.Height)
                    origen.DrawToBitmap(bmp, New Rectangle(0, 0, origen.Width, origen.Height))
                    bmp.Save(dlg.FileName, System.Drawing.Imaging.ImageFormat.Png)
                End Using
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        ' Closing the form ends the session from this button.
        Me.Close()
    End Sub

End Class
