' Builds an hourly comparison chart of two readings, from CCH_VAL and CCH_FACT, for one customer
' and company over the range typed into txtDesde and txtHasta, and sets up the chart's axis
' labels, scroll zoom, point highlights and display options. The BGComparador DoWork handler
' re-enters itself on the form's thread and loads both readings with parameterised queries. It
' places them on one table with a row per hour and binds that table to GraficoComp. While scanning
' that table it also stores the extremes, total and mean in the form-level fields ActivaMaxCom,
' ActivaMinCom, ActivaTotCom, NActivaCom and ActivaMedCom. Option Strict Off lets untyped DataRow
' values be compared, summed and parsed as dates without explicit casts.
Option Strict Off
Option Explicit On

Partial Public Class frmGrafica
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every control read and chart change happens in this handler, so it has to be running on the
    ''' UI thread before touching any of them.
    ''' </summary>
    Private Sub BGComparador_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGComparador.DoWork
        ' When raised on the worker thread, the same handler is invoked synchronously on the
        ' form's thread with the original sender and arguments, and the worker's call returns
        ' right after. The whole body therefore runs on the UI thread, and the form is blocked
        ' while the queries and chart setup run.
        If Me.InvokeRequired Then
            Me.Invoke(New System.ComponentModel.DoWorkEventHandler(AddressOf BGComparador_DoWork), sender, e)
            Return
        End If
        Try

            Dim UnidadHoras As String = "Horas"
            ' Used only as the Y-axis title below, next to the hourly X axis.
            Dim UnidadUnidades As String = "kWh"

            Dim Importe As Double = 0
            Dim F As DateTime
            Dim T As DateTime

            ' CDate follows the current culture. Text that is not a date throws here, and the
            ' Catch reports it before the chart has been touched.
            F = CDate(txtDesde.Text)
            T = CDate(txtHasta.Text)


            ' activaeinc is divided by 1000 so the plotted values are in the kWh unit named on the
            ' Y axis.
            Dim cmBase1 As New SqlClient.SqlCommand("select (activaeinc/1000) as activaeinc, fechamed from CCH_VAL where Cliente = @Cliente and Empresa = @Empresa" _
                               & " and fechamed > @Desde and fechamed <= @Hasta order by Fechamed", dbTM)
            cmBase1.Parameters.AddWithValue("@Cliente", txtAbonado.Text)
            cmBase1.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
            cmBase1.Parameters.AddWithValue("@Desde", F.Date)
            ' The window is exclusive at the start of Desde's day and inclusive at midnight after
            ' Hasta's day. With Desde and Hasta on the same day, it keeps readings stamped from
            ' 01:00 of that day to 00:00 of the next, 24 in all. That matches the 24 hourly rows
            ' built below.
            cmBase1.Parameters.AddWithValue("@Hasta", T.AddDays(1).Date)
            Dim daBase1 As New SqlClient.SqlDataAdapter(cmBase1)
            Dim dtBase1 As New DataTable
            daBase1.Fill(dtBase1)

            ' The same query and parameters run against CCH_FACT. The result becomes the
            ' Facturable series, and its rows are matched to hours exactly as the first set's are.
            Dim cmBase2 As New SqlClient.SqlCommand("select (activaeinc/1000) as activaeinc, fechamed from CCH_FACT where Cliente = @Cliente and Empresa = @Empresa" _
                               & " and fechamed > @Desde and fechamed <= @Hasta order by Fechamed", dbTM)
            cmBase2.Parameters.AddWithValue("@Cliente", txtAbonado.Text)
            cmBase2.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
            cmBase2.Parameters.AddWithValue("@Desde", F.Date)
            cmBase2.Parameters.AddWithValue("@Hasta", T.AddDays(1).Date)
            Dim daBase2 As New SqlClient.SqlDataAdapter(cmBase2)
            Dim dtBase2 As New DataTable
            daBase2.Fill(dtBase2)

            Dim flag As Boolean = True
            Dim flagB1 As Boolean = True
            Dim flagB2 As Boolean = True


            ' This table is bound to the chart, with one row per hour. fechamed is the matching
            ' key, fechaMostrar is the X text, and the V and F columns hold the CCH_VAL and
            ' CCH_FACT values. A cell with no reading stays DBNull, which the extremes scan below
            ' skips.
            Dim dt As New DataTable
            dt.Columns.Add("activaeincB", Type.GetType("System.Double"))
            dt.Columns.Add("activaeincV", Type.GetType("System.Double"))
            dt.Columns.Add("activaeincF", Type.GetType("System.Double"))
            dt.Columns.Add("fechamed", Type.GetType("System.DateTime"))
            dt.Columns.Add("fechaMostrar", Type.GetType("System.String"))

            Dim dr As DataRow

            ' This is the start of the hourly grid. Rows are built at fechaiter plus k hours, so
            ' fechaiter itself gets no row.
            Dim fechaiter As DateTime = DateTime.Parse(F)
            ' This is the number of hourly rows: the hours from Desde to midnight after Hasta.
            ' Example: with Desde at midnight and Hasta three days later, this gives 96. The same
            ' count picks the scroll-bar zoom further down.
            Dim maxIter As Long = DateDiff(DateInterval.Hour, fechaiter, DateTime.Parse(T).AddDays(1), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)

            ' k starts at 1, so the first row is one hour after Desde and the last is exactly
            ' maxIter hours after it. This lines up with the query's exclusive start and inclusive
            ' end.
            For k As Long = 1 To maxIter

                Dim ncontratacion As Boolean = False

                If Not ncontratacion Then
                    dr = dt.NewRow


                    ' Noon rows carry the day's date as X text and every other row carries a
                    ' two-digit hour, such as 09 for 9:00 or 00 for midnight. Each day is
                    ' therefore named once, at its midpoint.
                    If fechaiter.AddHours(k).Hour = 12 Then
                        dr("fechaMostrar") = fechaiter.AddHours(k).ToShortDateString
                    Else
                        dr("fechaMostrar") = fechaiter.AddHours(k).Hour.ToString.PadLeft(2, "0")
                    End If
                    dr("fechamed") = fechaiter.AddHours(k)

                    dt.Rows.Add(dr)
                End If


            Next

            ' Each reading goes on the first hourly row with an equal timestamp. A reading whose
            ' time is not one of the grid hours is dropped. The nested scan costs rows times
            ' readings comparisons.
            For Each drVal As DataRow In dtBase1.Rows
                For Each dr In dt.Rows
                    If DateTime.Parse(drVal("fechamed")) = DateTime.Parse(dr("fechamed")) Then
                        dr("activaeincV") = drVal("activaeinc")
                        Exit For
                    End If
                Next
            Next



            ' The second result set is matched the same way, filling activaeincF. A repeated
            ' timestamp in either set lands on the same row, so the later reading overwrites the
            ' earlier one.
            For Each drVal As DataRow In dtBase2.Rows
                For Each dr In dt.Rows
                    If DateTime.Parse(drVal("fechamed")) = DateTime.Parse(dr("fechamed")) Then
                        dr("activaeincF") = drVal("activaeinc")
                        Exit For
                    End If
                Next

            Next

            ' Clearing the series makes a repeated run replace the previous chart instead of
            ' adding to it. Series are indexed in the order they are added, 0 for Validada and 1
            ' for Facturable, and the point styles below use those indexes.
            Dim cSeries As C1.Win.C1Chart.ChartDataSeriesCollection = GraficoComp.ChartGroups(0).ChartData.SeriesList
            cSeries.Clear()


            Dim dsVal As C1.Win.C1Chart.ChartDataSeries = cSeries.AddNewSeries
            ' The chart replaces {#YVAL} in the tooltip with the hovered point's Y value.
            dsVal.TooltipText = "Validada ({#YVAL})"
            dsVal.Label = "Validada"
            dsVal.DataLabel.Visible = True
            dsVal.DataLabel.Offset = -2
            dsVal.DataLabel.Compass = C1.Win.C1Chart.LabelCompassEnum.NorthWest
            dsVal.FillStyle.Alpha = 100
            dsVal.LineStyle.Color = Color.Blue
            dsVal.SymbolStyle.Size = 3
            dsVal.SymbolStyle.Color = Color.BlueViolet
            dsVal.SymbolStyle.OutlineColor = Color.Violet
            dsVal.LineStyle.Thickness = 2

            Dim dsFact As C1.Win.C1Chart.ChartDataSeries = cSeries.AddNewSeries
            dsFact.TooltipText = "Facturable ({#YVAL})"
            dsFact.Label = "Facturable"
            dsFact.DataLabel.Visible = True
            dsFact.DataLabel.Offset = -2
            dsFact.DataLabel.Compass = C1.Win.C1Chart.LabelCompassEnum.NorthWest
            dsFact.FillStyle.Alpha = 100
            dsFact.LineStyle.Color = Color.Green


            dsFact.SymbolStyle.Size = 3
            dsFact.SymbolStyle.Color = Color.GreenYellow
            dsFact.SymbolStyle.OutlineColor = Color.Yellow
            dsFact.LineStyle.Thickness = 2
            ' The total restarts at zero on each run. NActivaCom is only incremented in this
            ' method, so its starting value is whatever the form field already holds.
            ActivaMedCom = 0
            ActivaTotCom = 0

            ' Both series read from dt. X comes from the text column fechaMostrar, and Y comes
            ' from the V column for Validada and the F column for Facturable.
            GraficoComp.DataSource = dt
            dsVal.X.DataField = "fechaMostrar"
            dsVal.Y.DataField = "activaeincV"
            dsFact.X.DataField = "fechaMostrar"
            dsFact.Y.DataField = "activaeincF"


            'Get the Activa máxima
            Dim sembrado As Boolean = False
            For K As Integer = 0 To dt.Rows.Count - 1
                ' On the first row holding a reading, the extremes are seeded from it (B, else V,
                ' else F), then compared with V and F. The block below repeats the same
                ' comparisons for that row, which leaves max and min unchanged.
                If Not sembrado Then
                    For Each col As String In {"activaeincB", "activaeincV", "activaeincF"}
                        If Not sembrado AndAlso Not IsDBNull(dt.Rows(K)(col)) Then
                            ActivaMaxCom = dt.Rows(K)(col)
                            ActivaMinCom = dt.Rows(K)(col)
                            sembrado = True
                        End If
                    Next
                    If Not IsDBNull(dt.Rows(K)("activaeincV")) Then
                        If dt.Rows(K)("activaeincV").ToString <> "" Then

                            If dt.Rows(K)("activaeincV") > ActivaMaxCom Then
                                ActivaMaxCom = dt.Rows(K)("activaeincV")
                            End If
                        End If
                        If dt.Rows(K)("activaeincV").ToString <> "" Then
                            If dt.Rows(K)("activaeincV") < ActivaMinCom Then
                                ActivaMinCom = dt.Rows(K)("activaeincV")
                            End If
                        End If
                    End If
                    If Not IsDBNull(dt.Rows(K)("activaeincF")) Then
                        If dt.Rows(K)("activaeincF").ToString <> "" Then
                            If dt.Rows(K)("activaeincF") > ActivaMaxCom Then
                                ActivaMaxCom = dt.Rows(K)("activaeincF")
                            End If
                        End If
                        If dt.Rows(K)("activaeincF").ToString <> "" Then
                            If dt.Rows(K)("activaeincF") < ActivaMinCom Then
                                ActivaMinCom = dt.Rows(K)("activaeincF")
                            End If
                        End If
                    End If
                End If
                ' Only the B column feeds the total and count behind the mean. V and F values can
                ' widen the max and min, but they never enter ActivaTotCom or NActivaCom.
                If Not IsDBNull(dt.Rows(K)("activaeincB")) Then
                    If dt.Rows(K)("activaeincB").ToString <> "" Then
                        If dt.Rows(K)("activaeincB") > ActivaMaxCom Then
                            ActivaMaxCom = dt.Rows(K)("activaeincB")
                        End If
                    End If
                    If dt.Rows(K)("activaeincB").ToString <> "" Then
                        If dt.Rows(K)("activaeincB") < ActivaMinCom Then
                            ActivaMinCom = dt.Rows(K)("activaeincB")
                        End If
                    End If
                    ActivaTotCom += dt.Rows(K)("ActivaeincB")
                    NActivaCom += 1
                End If

                If Not IsDBNull(dt.Rows(K)("activaeincV")) Then
                    If dt.Rows(K)("activaeincV").ToString <> "" Then
                        If dt.Rows(K)("activaeincV") > ActivaMaxCom Then
                            ActivaMaxCom = dt.Rows(K)("activaeincV")
                        End If
                    End If
                    If dt.Rows(K)("activaeincV").ToString <> "" Then
                        If dt.Rows(K)("activaeincV") < ActivaMinCom Then
                            ActivaMinCom = dt.Rows(K)("activaeincV")
                        End If
                    End If
                End If
                If Not IsDBNull(dt.Rows(K)("activaeincF")) Then
                    If dt.Rows(K)("activaeincF").ToString <> "" Then
                        If dt.Rows(K)("activaeincF") > ActivaMaxCom Then
                            ActivaMaxCom = dt.Rows(K)("activaeincF")
                        End If
                    End If
                    If dt.Rows(K)("activaeincF").ToString <> "" Then
                        If dt.Rows(K)("activaeincF") < ActivaMinCom Then
                            ActivaMinCom = dt.Rows(K)("activaeincF")
                        End If
                    End If
                End If

            Next

            ' This is the mean over the counted B values. Example: B values 2 and 4 with
            ' NActivaCom starting at 0 give 6 / 2 = 3.
            ActivaMedCom = ActivaTotCom / NActivaCom

            ' X annotations come from the value labels added below rather than from the bound
            ' text. Only noon and midnight rows get a label.
            GraficoComp.ChartArea.AxisX.AnnoMethod = C1.Win.C1Chart.AnnotationMethodEnum.ValueLabels 'Anotaciones por puntos en x de texto
            GraficoComp.ChartArea.AxisX.ValueLabels.Clear()
            Dim vlCount As Integer = 0
            ' vlCount is the row's position in dt, so each label's NumericValue points at that
            ' row's place along the X axis.
            For Each drGrafico As DataRow In dt.Rows
                If DateTime.Parse(drGrafico("fechamed")).Hour = 12 Then

                    Dim vl As C1.Win.C1Chart.ValueLabel
                    vl = GraficoComp.ChartArea.AxisX.ValueLabels.AddNewLabel
                    vl.Appearance = C1.Win.C1Chart.ValueLabelAppearanceEnum.Custom
                    vl.MarkerSize = 0
                    vl.Color = Color.Black
                    ' The leading line break puts the date on a second line under the tick.
                    vl.Text = vbCrLf & DateTime.Parse(drGrafico("fechamed")).ToShortDateString

                    vl.NumericValue = vlCount
                    vl.GridLine = False
                End If
                ' Midnight rows get a label with no text but with a grid line, which draws a
                ' separator between days. Noon rows get the date text and no grid line.
                If DateTime.Parse(drGrafico("fechamed")).Hour = 0 Then

                    Dim vl As C1.Win.C1Chart.ValueLabel
                    vl = GraficoComp.ChartArea.AxisX.ValueLabels.AddNewLabel
                    vl.Appearance = C1.Win.C1Chart.ValueLabelAppearanceEnum.Custom
                    vl.MarkerSize = 0
                    vl.Color = Color.Black
                    vl.NumericValue = vlCount
                    vl.GridLine = True

                End If
                vlCount += 1
            Next

            GraficoComp.ChartArea.AxisX.NoAnnoOverlap = True


            ' Six point styles mark extremes with a larger, outlined symbol. The first three mark
            ' the highest Y and the last three the lowest Y for series indexes 0 to 2. Each has
            ' its own outline colour.
            Dim pSeries As C1.Win.C1Chart.PointStylesCollection = GraficoComp.ChartGroups(0).ChartData.PointStylesList
            pSeries.Clear()

            Dim ps1 As C1.Win.C1Chart.PointStyle = pSeries.AddNewPointStyle
            ps1.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.DashDotDot 'Patron de linea
            ps1.SymbolStyle.Color = Color.MistyRose 'Color
            ps1.SymbolStyle.OutlineColor = Color.DarkOrange
            ps1.SymbolStyle.OutlineWidth = 1
            ps1.SymbolStyle.Size = 9
            ps1.Selection = C1.Win.C1Chart.PointStyleSelectionEnum.SeriesMaxY
            ps1.PointIndex = 0
            ps1.SeriesIndex = 0

            Dim ps2 As C1.Win.C1Chart.PointStyle = pSeries.AddNewPointStyle
            ps2.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.DashDotDot 'Patron de linea
            ps2.SymbolStyle.Color = Color.MistyRose 'Color
            ps2.SymbolStyle.OutlineColor = Color.Blue
            ps2.SymbolStyle.OutlineWidth = 1
            ps2.SymbolStyle.Size = 9
            ps2.Selection = C1.Win.C1Chart.PointStyleSelectionEnum.SeriesMaxY
            ps2.PointIndex = 1
            ps2.SeriesIndex = 1

            Dim ps3 As C1.Win.C1Chart.PointStyle = pSeries.AddNewPointStyle
            ps3.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.DashDotDot 'Patron de linea
            ps3.SymbolStyle.Color = Color.MistyRose 'Color
            ps3.SymbolStyle.OutlineColor = Color.YellowGreen
            ps3.SymbolStyle.OutlineWidth = 1
            ps3.SymbolStyle.Size = 9
            ps3.Selection = C1.Win.C1Chart.PointStyleSelectionEnum.SeriesMaxY
            ps3.PointIndex = 2
            ps3.SeriesIndex = 2


            Dim ps4 As C1.Win.C1Chart.PointStyle = pSeries.AddNewPointStyle
            ps4.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.DashDotDot 'Patron de linea
            ps4.SymbolStyle.Color = Color.MistyRose 'Color
            ps4.SymbolStyle.OutlineColor = Color.Tomato
            ps4.SymbolStyle.OutlineWidth = 1
            ps4.SymbolStyle.Size = 9
            ps4.Selection = C1.Win.C1Chart.PointStyleSelectionEnum.SeriesMinY
            ps4.PointIndex = 0
            ps4.SeriesIndex = 0

            Dim ps5 As C1.Win.C1Chart.PointStyle = pSeries.AddNewPointStyle
            ps5.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.DashDotDot 'Patron de linea
            ps5.SymbolStyle.Color = Color.MistyRose 'Color
            ps5.SymbolStyle.OutlineColor = Color.DarkViolet
            ps5.SymbolStyle.OutlineWidth = 1
            ps5.SymbolStyle.Size = 9
            ps5.Selection = C1.Win.C1Chart.PointStyleSelectionEnum.SeriesMinY
            ps5.PointIndex = 1
            ps5.SeriesIndex = 1

            Dim ps6 As C1.Win.C1Chart.PointStyle = pSeries.AddNewPointStyle
            ps6.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.DashDotDot 'Patron de linea
            ps6.SymbolStyle.Color = Color.MistyRose 'Color
            ps6.SymbolStyle.OutlineColor = Color.DarkGreen
            ps6.SymbolStyle.OutlineWidth = 1
            ps6.SymbolStyle.Size = 9
            ps6.Selection = C1.Win.C1Chart.PointStyleSelectionEnum.SeriesMinY
            ps6.PointIndex = 2
            ps6.SeriesIndex = 2




            GraficoComp.ChartArea.AxisX.Text = UnidadHoras

            If Importe = 0 Then
                Importe = 0.5
            End If

            GraficoComp.ChartArea.AxisY.Text = UnidadUnidades


            GraficoComp.ChartArea.AxisX.ScrollBar.Appearance = C1.Win.C1Chart.ScrollBarAppearanceEnum.Web


            ' These are the fractions offered in the scroll bar's zoom menu, from two tenths of
            ' the axis up to all of it. The starting fraction is chosen from maxIter below.
            With GraficoComp.ChartArea.AxisX.ScrollBar.ScaleMenuItems
                .Clear()
                .Add(0.2, "2:10")
                .Add(0.4, "4:10")
                .Add(0.6, "6:10")
                .Add(0.8, "8:10")
                .Add(1.0, "10:10")
            End With

            ' Longer ranges show a smaller fraction of the axis at once. Thresholds are hours: 696
            ' is 29 days, 168 is 7 days, 72 is 3 days. Example: a 30-day range (720 h) shows 5% at
            ' a time. At 72 hours or fewer, the whole axis is shown.
            Select Case maxIter
                Case Is > 696
                    GraficoComp.ChartArea.AxisX.ScrollBar.Scale = 0.05
                Case Is > 576
                    GraficoComp.ChartArea.AxisX.ScrollBar.Scale = 0.1
                Case Is > 432
                    GraficoComp.ChartArea.AxisX.ScrollBar.Scale = 0.2
                Case Is > 336
                    GraficoComp.ChartArea.AxisX.ScrollBar.Scale = 0.3
                Case Is > 216
                    GraficoComp.ChartArea.AxisX.ScrollBar.Scale = 0.4
                Case Is > 168
                    GraficoComp.ChartArea.AxisX.ScrollBar.Scale = 0.5
                Case Is > 144
                    GraficoComp.ChartArea.AxisX.ScrollBar.Scale = 0.6
                Case Is > 120
                    GraficoComp.ChartArea.AxisX.ScrollBar.Scale = 0.7
                Case Is > 72
                    GraficoComp.ChartArea.AxisX.ScrollBar.Scale = 0.8
                Case Else
                    GraficoComp.ChartArea.AxisX.ScrollBar.Scale = 1.0
            End Select

            GraficoComp.ChartArea.AxisX.ScrollBar.Visible = True


            ' This is an unstacked XY plot, so both lines are drawn against the same Y scale
            ' rather than added together.
            GraficoComp.ChartGroups(0).ChartType = C1.Win.C1Chart.Chart2DTypeEnum.XYPlot
            GraficoComp.ChartGroups(0).Stacked = False
            GraficoComp.UseAntiAliasedGraphics = True
            GraficoComp.UseAntiAliasedText = True

            ' The spline fit draws a smooth curve through the hourly points instead of straight
            ' segments.
            dsVal.FitType = C1.Win.C1Chart.FitTypeEnum.Spline 'Mostrar linea
            ' The checkboxes set each series' visibility for this run only. Both series stay bound
            ' to dt whether shown or hidden.
            If cbVal.Checked Then
                dsVal.Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            Else
                dsVal.Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide
            End If

            dsFact.FitType = C1.Win.C1Chart.FitTypeEnum.Spline 'Mostrar linea
            If cbFact.Checked Then
                dsFact.Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            Else
                dsFact.Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide
            End If

            GraficoComp.ToolTip.SelectAction = C1.Win.C1Chart.SelectActionEnum.MouseHover
            GraficoComp.ToolTip.InitialDelay = 0
            GraficoComp.ToolTip.Enabled = True

            ' The working style s ends up as the legend's style, whose background is made
            ' transparent with no gradient.
            GraficoComp.Legend.Visible = True
            Dim s As C1.Win.C1Chart.Style
            s = GraficoComp.Style
            s = GraficoComp.Legend.Style
            s.BackColor = Color.Transparent
            s.GradientStyle = C1.Win.C1Chart.GradientStyleEnum.None

            ' Hovering over a legend entry highlights that series on the plot.
            GraficoComp.ChartGroups(0).ChartData.HighLight.Activation = C1.Win.C1Chart.HighlightActivationEnum.LegendHover


        Catch ex As Exception

            ' Any failure, from bad date text to a query or chart error, is reported here and ends
            ' the handler. Chart changes made before the failure are kept. Because the body runs
            ' on the UI thread, the message box is shown from that thread.
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)


        End Try

    End Sub


End Class
