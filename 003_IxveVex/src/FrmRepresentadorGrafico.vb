' Draws one X/Y series in the chart control grafico, either from a SQL query run on Datos.db or
' from a DataTable the caller already holds. Both entry points bind the columns named X and Y, set
' the axis titles and Y limits, and then call CambiarDiseño. CambiarDiseño reads the chart-type
' option controls and redraws the same series as bars, lines, curves, areas or steps, in 2D or 3D,
' and it runs again whenever one of those options changes. Toolbar buttons scale both axis
' scrollbars to zoom and print the chart on a landscape page.
Imports C1.Win.C1Chart
Imports System.Data.SqlClient

Public Class frmRepresentadorGrafico

    ''' <summary>
    ''' The query text, command, adapter and result table from the last MostrarGraficaPorConsulta
    ''' call are kept here, so they can still be reached after that method returns.
    ''' </summary>
    Public sConsultaGrafica As String
    Public cmdConsultaGrafica As SqlCommand
    Public daConsultaGrafica As SqlDataAdapter
    Public dtConsultaGrafica As DataTable

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        On Error GoTo Err_Salir
        Me.Close()
        Exit Sub
Err_Salir:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' The query must return columns named X and Y. Unlike MostrarGrafica, the Y axis bounds here
    ''' are the raw minimum and maximum with no margin. Because of Resume Next, a failing step shows
    ''' its message and the following lines still run.
    ''' </summary>
    Sub MostrarGraficaPorConsulta(Consulta As String, Cabecera As String, literalX As String, literalY As String)
        On Error GoTo Err_MostrarGraficaPorConsulta

        lblTitulo.Text = Cabecera
        sConsultaGrafica = Consulta
        cmdConsultaGrafica = New SqlCommand(sConsultaGrafica, Datos.db)
        daConsultaGrafica = New SqlDataAdapter(cmdConsultaGrafica)
        dtConsultaGrafica = New DataTable
        daConsultaGrafica.Fill(dtConsultaGrafica)
        grafico.DataSource = dtConsultaGrafica
        With grafico.ChartGroups(0).ChartData.SeriesList
            .Clear()
            With .AddNewSeries
                .X.DataField = "X"
                .Y.DataField = "Y"
            End With
        End With
        grafico.ChartArea.AxisX.Text = literalX
        ' Compute with an empty filter takes the aggregate over every row of the table.
        grafico.ChartArea.AxisY.Min = CDbl(dtConsultaGrafica.Compute("Min(Y)", ""))
        grafico.ChartArea.AxisY.Text = literalY
        grafico.ChartArea.AxisY.Max = CDbl(dtConsultaGrafica.Compute("Max(Y)", ""))
        CambiarDiseño()

        Exit Sub
Err_MostrarGraficaPorConsulta:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Expects columns named X and Y. The first column of the first row is also read to decide how
    ''' to rotate the X labels. Any exception is shown in a message box and is not passed to the
    ''' caller.
    ''' </summary>
    Sub MostrarGrafica(tabla As DataTable, Cabecera As String, literalX As String, literalY As String)
        Try
            lblTitulo.Text = Cabecera
            grafico.DataSource = tabla
            ' The rotation is picked by row count only when the first label is longer than three
            ' characters. For example, 30 rows with the label "Enero" give -60. When the label is
            ' shorter, the previous rotation is left as it was.
            If tabla.Rows.Count > 45 And tabla.Rows(0)(0).ToString.Length > 3 Then
                grafico.ChartArea.AxisX.AnnotationRotation = -90
            ElseIf tabla.Rows.Count > 35 And tabla.Rows(0)(0).ToString.Length > 3 Then
                grafico.ChartArea.AxisX.AnnotationRotation = -75
            ElseIf tabla.Rows.Count > 25 And tabla.Rows(0)(0).ToString.Length > 3 Then
                grafico.ChartArea.AxisX.AnnotationRotation = -60
            ElseIf tabla.Rows.Count > 10 And tabla.Rows(0)(0).ToString.Length > 3 Then
                grafico.ChartArea.AxisX.AnnotationRotation = -45
            ElseIf tabla.Rows(0)(0).ToString.Length > 3 Then
                grafico.ChartArea.AxisX.AnnotationRotation = 0
            End If
            With grafico.ChartGroups(0).ChartData.SeriesList
                .Clear()
                With .AddNewSeries
                    grafico.ChartArea.AxisX.ScrollBar.Visible = True
                    If tabla.Rows.Count = 24 Then
                        grafico.ChartArea.AxisX.ScrollBar.Min = 0
                    Else
                        ' The scrollbar range reaches half a unit past each end. For example, 12
                        ' rows give -0.5 to 12.5. A table of exactly 24 rows starts at 0 instead.
                        grafico.ChartArea.AxisX.ScrollBar.Min = -0.5
                    End If
                    grafico.ChartArea.AxisX.ScrollBar.Max = tabla.Rows.Count + 0.5
                    .X.DataField = "X"
                    .Y.DataField = "Y"
                End With
            End With
            grafico.ChartArea.AxisX.Text = literalX
            Dim min As String = tabla.Compute("Min(Y)", "").ToString
            Dim max As String = tabla.Compute("Max(Y)", "").ToString
            Dim minimo As Double = Double.Parse(min)
            Dim maximo As Double = Double.Parse(max)
            ' Adds a 10% margin away from zero, and the axis always includes zero. For example, Y
            ' values from -20 to 50 give an axis from -22 to 55, and values from 5 to 50 give 0 to
            ' 55.
            If minimo < 0 Then
                minimo = minimo * 1.1
            Else
                minimo = 0
            End If
            If maximo > 0 Then
                maximo = maximo * 1.1
            Else
                maximo = 0
            End If

            grafico.ChartArea.AxisY.Min = minimo
            grafico.ChartArea.AxisY.Max = maximo
            grafico.ChartArea.AxisY.Text = literalY
            grafico.Refresh()
            CambiarDiseño()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' A single handler serves all eight type options, and each change simply reapplies
    ''' CambiarDiseño.
    ''' </summary>
    Private Sub Columnas_CheckedChanged(sender As Object, e As EventArgs) Handles Columnas.CheckedChanged, Lineas.CheckedChanged, Area.CheckedChanged, Pasos.CheckedChanged, Curvas.CheckedChanged, Col3D.CheckedChanged, Lineas3D.CheckedChanged, Area3D.CheckedChanged
        On Error GoTo Err_Columnas_CheckedChanged
        CambiarDiseño()
        Exit Sub
Err_Columnas_CheckedChanged:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Series 0 is created with a spline fit if the list is empty, because the later steps index it
    ''' directly. The 3D and Stacked flags are set first, and the branches below may override
    ''' Stacked. For example, Lineas3D ends with Stacked = True. If no option is checked, the chart
    ''' type stays unchanged.
    ''' </summary>
    Private Sub CambiarDiseño()
        On Error GoTo Err_CambiarDiseño
        Dim dSerie As C1.Win.C1Chart.ChartDataSeries
        grafico.ChartArea.PlotArea.View3D.Depth = 30
        ' Uses 3D unstacked mode when any of Col3D, Area3D or Lineas3D is checked; otherwise uses
        ' 2D stacked mode.
        If Not (Col3D.Checked = False AndAlso Area3D.Checked = False) OrElse Lineas3D.Checked = True Then
            grafico.ChartGroups(0).Use3D = True
            grafico.ChartGroups(0).Stacked = False
        Else
            grafico.ChartGroups(0).Use3D = False
            grafico.ChartGroups(0).Stacked = True
        End If

        If grafico.ChartGroups(0).ChartData.SeriesList.Count = 0 Then
            dSerie = New C1.Win.C1Chart.ChartDataSeries()
            dSerie.FitType = FitTypeEnum.Spline
            grafico.ChartGroups(0).ChartData.SeriesList.Add(dSerie)
        End If

        grafico.ColorGeneration = ColorGeneration.ColorGenDark

        ' A symbol size of zero hides the point markers, so only the line or fill is drawn.
        grafico.ChartGroups(0).ChartData.SeriesList(0).SymbolStyle.Size = 0
        grafico.ChartGroups(0).ChartData.SeriesList(0).LineStyle.Thickness = 3

        If Columnas.Checked = True Or Col3D.Checked = True Then
            grafico.ChartGroups(0).ChartType = Chart2DTypeEnum.Bar
        ElseIf Lineas.Checked = True Or Lineas3D.Checked = True Then
            grafico.ChartGroups(0).ChartType = Chart2DTypeEnum.XYPlot
            grafico.ChartGroups(0).Stacked = True
            grafico.ChartGroups(0).ChartData.SeriesList(0).FitType = FitTypeEnum.Line
            grafico.ChartGroups(0).ChartData.SeriesList(0).Display = SeriesDisplayEnum.Show
        ElseIf Curvas.Checked = True Then
            grafico.ChartGroups(0).ChartType = Chart2DTypeEnum.XYPlot
            grafico.ChartGroups(0).Stacked = False
            grafico.ChartGroups(0).ChartData.SeriesList(0).FitType = FitTypeEnum.Spline
            grafico.ChartGroups(0).ChartData.SeriesList(0).Display = SeriesDisplayEnum.Show
        ElseIf Area.Checked = True Or Area3D.Checked Then
            grafico.ChartGroups(0).ChartData.SeriesList(0).FitType = FitTypeEnum.Line
            grafico.ChartGroups(0).ChartData.SeriesList(0).Display = SeriesDisplayEnum.Show
            grafico.ChartGroups(0).ChartType = Chart2DTypeEnum.Area
        ElseIf Pasos.Checked = True Then
            grafico.ChartGroups(0).ChartType = Chart2DTypeEnum.Step
        End If

        grafico.Repaint = True
        grafico.Refresh()


        Exit Sub
Err_CambiarDiseño:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Custom.CheckedChanged
        On Error GoTo ERR_Custom_CheckedChanged
        ' The library's chart wizard opens only when Custom becomes checked; unchecking it does
        ' nothing.
        If Custom.Checked Then
            grafico.ShowWizard()
        End If
        Exit Sub
ERR_Custom_CheckedChanged:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub grafico_Load(sender As Object, e As EventArgs) Handles grafico.Load

    End Sub

    Private Sub BtnZoomIn_Click(sender As Object, e As EventArgs) Handles BtnZoomIn.Click
        ' Each click multiplies both scrollbar scales by 0.9, and zoom out divides by the same
        ' factor. So one click in and one click out return to the same scale, for example 1 → 0.9
        ' → 1.
        Dim step1 As Double = 0.9
        grafico.ChartArea.AxisX.ScrollBar.Scale *= step1
        grafico.ChartArea.AxisY.ScrollBar.Scale *= step1

    End Sub

    Private Sub BtnZoomOut_Click(sender As Object, e As EventArgs) Handles BtnZoomOut.Click
        Dim step1 As Double = 0.9
        grafico.ChartArea.AxisX.ScrollBar.Scale /= step1
        grafico.ChartArea.AxisY.ScrollBar.Scale /= step1
    End Sub

    Private Sub BtnReset_Click(sender As Object, e As EventArgs) Handles BtnReset.Click
        ' A scale of 1 shows the full axis range again.
        grafico.ChartArea.AxisX.ScrollBar.Scale = 1
        grafico.ChartArea.AxisY.ScrollBar.Scale = 1
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        ' Prints the 1000×600 area that starts 130 units down, scaled to fit a landscape page.
        Dim oPrintScale As PrintScaleEnum = PrintScaleEnum.ScaleToFit
        Dim oPosition As New Point(0, 130)
        Dim oSize As New Size(1000, 600)
        Dim oArea As New Rectangle(oPosition, oSize)
        Dim oPageSettings As New Printing.PageSettings
        oPageSettings.Landscape = True
        grafico.PrintChart(oPrintScale, oArea, oPageSettings)
    End Sub
End Class
