' Draws two hourly line charts of one customer's active energy over a date range: one from
' validated readings and one from billable readings. It also moves through a loaded customer table
' and exports DataSet tables to Excel. BGSeparadas_DoWork re-invokes itself on the UI thread and
' queries both tables. It pads each result to one row per hour, binds them to grafVal and
' grafFact, and sets axis labels, max/min markers and the initial scroll window. A completion
' handler shared by three workers copies form-level summary fields into labels. The navigation
' handlers keep regActual and txtAbonado in step with dt, then call cargarAbonado before clicking
' btnVer so the customer is loaded first.
Imports System.Runtime.InteropServices.Marshal
Imports System.Threading
Imports Ionic.Zip
Imports System.ComponentModel


Partial Public Class frmGrafica
    Inherits System.Windows.Forms.Form


    Private Sub BGSeparadas_DoWork(sender As Object, e As DoWorkEventArgs) Handles BGSeparadas.DoWork
        ' When called on the worker thread, the whole body is re-run on the UI thread through
        ' Invoke and the worker just waits. WinForms does not allow the text boxes and charts read
        ' and written below to be touched from another thread.
        If Me.InvokeRequired Then
            Me.Invoke(New DoWorkEventHandler(AddressOf BGSeparadas_DoWork), sender, e)
            Return
        End If
        Try
            Dim titx As String = "Horas"
            Dim tity As String = "kWh"

            Dim ValYvalor As Double
            ValYvalor = 0

            Dim cmd, cmd2 As SqlClient.SqlCommand
            Dim da, da2 As SqlClient.SqlDataAdapter
            Dim dsAux, dsAux2 As DataTable
            ' The text boxes are converted to DateTime implicitly with the current culture. A date
            ' that does not parse throws here, and the Catch at the end shows the message.
            Dim Desde As DateTime = txtDesde.Text
            Dim Hasta As DateTime = txtHasta.Text
            ' The filter is exclusive at Desde midnight and inclusive at midnight after Hasta. For
            ' Desde 01/03 and Hasta 02/03, that fetches 01/03 01:00 through 03/03 00:00, which is
            ' 48 hourly rows at most. activaeinc is divided by 1000, and the Y axis is titled kWh.
            cmd = New SqlClient.SqlCommand("select (activaeinc/1000) as activaeinc, fechamed from CCH_VAL where Cliente = @Cliente and Empresa = @Empresa and fechamed > @Desde and fechamed <= @Hasta order by Fechamed", dbTM)
            cmd.Parameters.AddWithValue("@Cliente", txtAbonado.Text)
            cmd.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
            cmd.Parameters.AddWithValue("@Desde", Desde.Date)
            cmd.Parameters.AddWithValue("@Hasta", Hasta.AddDays(1).Date)
            da = New SqlClient.SqlDataAdapter(cmd)
            dsAux = New DataTable
            da.Fill(dsAux)

            ' This is the same query and parameters against CCH_FACT, so the billable series
            ' covers exactly the same hours as the validated one.
            cmd2 = New SqlClient.SqlCommand("select (activaeinc/1000) as activaeinc, fechamed from CCH_FACT where Cliente = @Cliente and Empresa = @Empresa and fechamed > @Desde and fechamed <= @Hasta order by Fechamed", dbTM)
            cmd2.Parameters.AddWithValue("@Cliente", txtAbonado.Text)
            cmd2.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
            cmd2.Parameters.AddWithValue("@Desde", Desde.Date)
            cmd2.Parameters.AddWithValue("@Hasta", Hasta.AddDays(1).Date)
            da2 = New SqlClient.SqlDataAdapter(cmd2)
            dsAux2 = New DataTable
            da2.Fill(dsAux2)

            Dim lecturainicialVal As Boolean = True
            Dim lecturainicialFact As Boolean = True
            Dim lecturainicial As Boolean = True
            Dim dsAuxValRellena As DataTable = New DataTable()
            dsAuxValRellena.Columns.Add("activaeinc", Type.GetType("System.Double"))
            dsAuxValRellena.Columns.Add("fechamed", Type.GetType("System.String"))
            dsAuxValRellena.Columns.Add("fechamostrar", Type.GetType("System.DateTime"))

            Dim fechaIntVal As DateTime
            fechaIntVal = DateTime.Parse(Desde)

            Dim iVal As Long
            Dim DifHorasVal As Long
            ' This is the hour count of the range and drives every loop below. With fechaIntVal at
            ' 01/03 00:00 and Hasta 02/03, the difference to 03/03 00:00 is 48, so slots run from
            ' +1h to +48h.
            DifHorasVal = DateDiff(DateInterval.Hour, fechaIntVal, DateTime.Parse(Hasta).AddDays(1))
            For iVal = 1 To DifHorasVal

                ''Primer dsAux
                Dim HayLecVal As Boolean = False
                If HayLecVal = False Then
                    Dim dr As DataRow
                    dr = dsAuxValRellena.NewRow
                    dr("fechaMed") = fechaIntVal.AddHours(iVal).Hour.ToString().PadLeft(2, "0")
                    dr("fechamostrar") = fechaIntVal.AddHours(iVal)
                    dsAuxValRellena.Rows.Add(dr)
                End If
            Next

            Dim dsAuxVal As DataTable = New DataTable()
            dsAuxVal.Columns.Add("activaeinc", Type.GetType("System.Double"))
            dsAuxVal.Columns.Add("fechamed", Type.GetType("System.String"))
            dsAuxVal.Columns.Add("fechamostrar", Type.GetType("System.DateTime"))

            ' Each hour slot i gets exactly one row in dsAuxVal, in time order, by scanning all
            ' fetched rows for an exact timestamp match. The cost is hours times rows. The charts'
            ' axis labelling depends on this one-row-per-hour rule.
            For i = 1 To DifHorasVal
                Dim esta As Boolean = False

                For Each rw As DataRow In dsAux.Rows
                    ' rw("fechamed") is an Object, so this is a late-bound comparison with the
                    ' slot's DateTime. Only readings stamped exactly on the hour boundary match.
                    If rw("fechamed") = fechaIntVal.AddHours(i) Then

                        Dim dr As DataRow
                        dr = dsAuxVal.NewRow
                        dr("Activaeinc") = rw("activaeinc")
                        ' fechamed becomes a two-digit hour string used as the X field. For
                        ' example, 13:00 gives "13" and midnight gives "00". fechamostrar keeps
                        ' the full date and time for the axis labels built later.
                        dr("fechamed") = DateTime.Parse(rw("fechamed")).Hour.ToString().PadLeft(2, "0")
                        dr("fechamostrar") = DateTime.Parse(rw("fechamed"))
                        dsAuxVal.Rows.Add(dr)

                        esta = True
                        Exit For
                    End If
                Next

                ' An hour with no reading still gets a row, with activaeinc left as DBNull. That
                ' keeps later hours at their correct row position, so a gap shows where readings
                ' are missing.
                If esta = False Then
                    Dim dr As DataRow
                    dr = dsAuxVal.NewRow
                    dr("fechaMed") = (fechaIntVal.AddHours(i)).Hour.ToString().PadLeft(2, "0")
                    dr("fechamostrar") = fechaIntVal.AddHours(i)
                    dsAuxVal.Rows.Add(dr)
                End If
            Next


            ' This builds the billable series by the same hour-by-hour padding as dsAuxVal, over
            ' the same DifHorasVal slots, so both charts have equal row counts.
            Dim dsAuxFact As DataTable = New DataTable()
            dsAuxFact.Columns.Add("activaeinc", Type.GetType("System.Double"))
            dsAuxFact.Columns.Add("fechamed", Type.GetType("System.String"))
            dsAuxFact.Columns.Add("fechamostrar", Type.GetType("System.DateTime"))

            For i = 1 To DifHorasVal
                Dim esta As Boolean = False

                For Each rw As DataRow In dsAux2.Rows
                    If rw("fechamed") = fechaIntVal.AddHours(i) Then
                        Dim dr As DataRow
                        dr = dsAuxFact.NewRow
                        dr("Activaeinc") = rw("activaeinc")
                        dr("fechamed") = DateTime.Parse(rw("fechamed")).Hour.ToString().PadLeft(2, "0")
                        dr("fechamostrar") = DateTime.Parse(rw("fechamed"))
                        dsAuxFact.Rows.Add(dr)

                        esta = True
                        Exit For
                    End If
                Next

                If esta = False Then
                    Dim dr As DataRow
                    dr = dsAuxFact.NewRow
                    dr("fechaMed") = (fechaIntVal.AddHours(i)).Hour.ToString().PadLeft(2, "0")
                    dr("fechamostrar") = fechaIntVal.AddHours(i)
                    dsAuxFact.Rows.Add(dr)
                End If
            Next

            ' The series lists are cleared on every run, so each run starts from no series and
            ' adds exactly one.
            Dim scVal As C1.Win.C1Chart.ChartDataSeriesCollection = grafVal.ChartGroups(0).ChartData.SeriesList
            scVal.Clear()

            Dim dataSerieVal1 As C1.Win.C1Chart.ChartDataSeries = scVal.AddNewSeries()
            ' In C1Chart tooltip text, {#YVAL} is replaced by the Y value of the point under the
            ' mouse.
            dataSerieVal1.TooltipText = "Validada ({#YVAL})"
            dataSerieVal1.Label = "Validada"
            dataSerieVal1.DataLabel.Visible = True
            dataSerieVal1.DataLabel.Offset = -2
            dataSerieVal1.DataLabel.Compass = C1.Win.C1Chart.LabelCompassEnum.NorthEast
            dataSerieVal1.FillStyle.Alpha = 100
            dataSerieVal1.LineStyle.Color = Color.Blue
            dataSerieVal1.SymbolStyle.Size = 3
            dataSerieVal1.SymbolStyle.Color = Color.BlueViolet
            dataSerieVal1.SymbolStyle.OutlineColor = Color.Violet
            dataSerieVal1.LineStyle.Thickness = 2

            Dim scFact As C1.Win.C1Chart.ChartDataSeriesCollection = grafFact.ChartGroups(0).ChartData.SeriesList
            scFact.Clear()

            Dim dataSerieFact3 As C1.Win.C1Chart.ChartDataSeries = scFact.AddNewSeries()
            dataSerieFact3.TooltipText = "Facturable ({#YVAL})"
            dataSerieFact3.Label = "Facturable"
            dataSerieFact3.DataLabel.Visible = True
            dataSerieFact3.DataLabel.Offset = -2
            dataSerieFact3.DataLabel.Compass = C1.Win.C1Chart.LabelCompassEnum.NorthEast
            dataSerieFact3.FillStyle.Alpha = 100
            dataSerieFact3.LineStyle.Color = Color.Green
            dataSerieFact3.SymbolStyle.Size = 3
            dataSerieFact3.SymbolStyle.Color = Color.GreenYellow
            dataSerieFact3.SymbolStyle.OutlineColor = Color.Yellow
            dataSerieFact3.LineStyle.Thickness = 2


            ' Both DataSources are assigned here, inside the grafVal block, before the X and Y
            ' fields are named on each series.
            With Me.grafVal
                .DataSource = dsAuxVal
                dataSerieVal1.X.DataField = "fechamed"
                dataSerieVal1.Y.DataField = "activaeinc"
                grafFact.DataSource = dsAuxFact
                dataSerieFact3.X.DataField = "fechamed"
                dataSerieFact3.Y.DataField = "activaeinc"

                'Añadir linea cada 12 y síla primera = false
                Dim contVal As Integer = 0
                ' In ValueLabels mode the X axis shows only the labels added below. contVal counts
                ' rows, so each label's NumericValue is a row index. That only lines up with the
                ' right hour because the padding above guarantees one row per hour.
                grafVal.ChartArea.AxisX.AnnoMethod = C1.Win.C1Chart.AnnotationMethodEnum.ValueLabels
                grafVal.ChartArea.AxisX.ValueLabels.Clear()

                contVal = 0
                For Each dr As DataRow In dsAuxVal.Rows
                    ' At each noon row, a label with the date is placed, preceded by a line break
                    ' so it sits below the hour ticks and near the middle of the day. For a range
                    ' starting at 01/03 00:00, row 11 is 12:00, so 01/03 is labelled at 11.
                    If DateTime.Parse(dr("fechamostrar")).Hour = 12 Then
                        Dim lab As C1.Win.C1Chart.ValueLabel = grafVal.ChartArea.AxisX.ValueLabels.AddNewLabel()
                        lab.Appearance = C1.Win.C1Chart.ValueLabelAppearanceEnum.Custom
                        lab.MarkerSize = 0
                        lab.Color = System.Drawing.Color.Black
                        lab.Text = vbCrLf & DateTime.Parse(dr("fechamostrar")).ToShortDateString
                        lab.NumericValue = contVal
                        lab.GridLine = False
                    End If
                    ' At each midnight row, a label with no text but with a grid line marks the
                    ' day boundary. In the same example, row 23 is 02/03 00:00, so a vertical line
                    ' is drawn at 23.
                    If DateTime.Parse(dr("fechamostrar")).Hour = 0 Then
                        Dim lab As C1.Win.C1Chart.ValueLabel = grafVal.ChartArea.AxisX.ValueLabels.AddNewLabel()
                        lab.Appearance = C1.Win.C1Chart.ValueLabelAppearanceEnum.Custom
                        lab.MarkerSize = 0
                        lab.Color = System.Drawing.Color.Black

                        lab.NumericValue = contVal
                        lab.GridLine = True
                    End If
                    contVal += 1
                Next
            End With

            With Me.grafFact
                Dim contFact As Integer = 0
                grafFact.ChartArea.AxisX.AnnoMethod = C1.Win.C1Chart.AnnotationMethodEnum.ValueLabels
                grafFact.ChartArea.AxisX.ValueLabels.Clear()

                contFact = 0
                ' This uses the same noon-date and midnight-gridline labelling as grafVal, counted
                ' over dsAuxFact rows.
                For Each dr As DataRow In dsAuxFact.Rows
                    If DateTime.Parse(dr("fechamostrar")).Hour = 12 Then
                        Dim lab As C1.Win.C1Chart.ValueLabel = grafFact.ChartArea.AxisX.ValueLabels.AddNewLabel()
                        lab.Appearance = C1.Win.C1Chart.ValueLabelAppearanceEnum.Custom
                        lab.MarkerSize = 0
                        lab.Color = System.Drawing.Color.Black
                        lab.Text = vbCrLf & DateTime.Parse(dr("fechamostrar")).ToShortDateString
                        lab.NumericValue = contFact
                        lab.GridLine = False
                    End If
                    If DateTime.Parse(dr("fechamostrar")).Hour = 0 Then
                        Dim lab As C1.Win.C1Chart.ValueLabel = grafFact.ChartArea.AxisX.ValueLabels.AddNewLabel()
                        lab.Appearance = C1.Win.C1Chart.ValueLabelAppearanceEnum.Custom
                        lab.MarkerSize = 0
                        lab.Color = System.Drawing.Color.Black
                        lab.NumericValue = contFact
                        lab.GridLine = True
                    End If

                    contFact += 1
                Next
            End With

            Me.grafVal.ChartArea.AxisX.NoAnnoOverlap = True
            Me.grafFact.ChartArea.AxisX.NoAnnoOverlap = True

            ''MAXIMO
            Dim psc As C1.Win.C1Chart.PointStylesCollection = grafVal.ChartGroups(0).ChartData.PointStylesList
            Dim pscFact As C1.Win.C1Chart.PointStylesCollection = grafFact.ChartGroups(0).ChartData.PointStylesList
            ' Both point style lists are cleared before adding, so each chart ends with exactly
            ' two styles, Max then Min, applied to series 0. These mark the highest and lowest
            ' hourly values with larger outlined symbols.
            psc.Clear()
            pscFact.Clear()

            Dim ps = psc.AddNewPointStyle()
            ps.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
            ps.SymbolStyle.Color = Color.MistyRose
            ps.SymbolStyle.OutlineColor = Color.Blue
            ps.SymbolStyle.OutlineWidth = 2
            ps.SymbolStyle.Size = 8
            ps.Selection = C1.Win.C1Chart.PointStyleSelectionEnum.Max
            ps.PointIndex = 0
            ps.SeriesIndex = 0

            Dim psFact = pscFact.AddNewPointStyle()
            psFact.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
            psFact.SymbolStyle.Color = Color.MistyRose
            psFact.SymbolStyle.OutlineColor = Color.YellowGreen
            psFact.SymbolStyle.OutlineWidth = 2
            psFact.SymbolStyle.Size = 8
            psFact.Selection = C1.Win.C1Chart.PointStyleSelectionEnum.Max
            psFact.PointIndex = 0
            psFact.SeriesIndex = 0

            ''MINIMO
            Dim ps2 = psc.AddNewPointStyle()
            ps2.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
            ps2.SymbolStyle.Color = Color.MistyRose
            ps2.SymbolStyle.OutlineColor = Color.DarkViolet
            ps2.SymbolStyle.OutlineWidth = 2
            ps2.SymbolStyle.Size = 8
            ps2.Selection = C1.Win.C1Chart.PointStyleSelectionEnum.Min
            ps2.PointIndex = 0
            ps2.SeriesIndex = 0

            Dim ps2Fact = pscFact.AddNewPointStyle()
            ps2Fact.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
            ps2Fact.SymbolStyle.Color = Color.MistyRose
            ps2Fact.SymbolStyle.OutlineColor = Color.DarkGreen
            ps2Fact.SymbolStyle.OutlineWidth = 2
            ps2Fact.SymbolStyle.Size = 8
            ps2Fact.Selection = C1.Win.C1Chart.PointStyleSelectionEnum.Min
            ps2Fact.PointIndex = 0
            ps2Fact.SeriesIndex = 0


            If ValYvalor = 0 Then ValYvalor = 0.5


            Me.grafVal.ChartArea.AxisX.Text = titx
            Me.grafVal.ChartArea.AxisY.Text = tity
            Me.grafFact.ChartArea.AxisX.Text = titx
            Me.grafFact.ChartArea.AxisY.Text = tity

            ' DoubleRange gives the X scroll bar adjustable ends. The ScaleMenuItems offer fixed
            ' fractions of the full range, from 2:10 to 10:10.
            Me.grafVal.ChartArea.AxisX.ScrollBar.Appearance = C1.Win.C1Chart.ScrollBarAppearanceEnum.DoubleRange
            With grafVal.ChartArea.AxisX.ScrollBar
                .ScaleMenuItems.Clear()
                .ScaleMenuItems.Add(0.2, "2:10")
                .ScaleMenuItems.Add(0.4, "4:10")
                .ScaleMenuItems.Add(0.6, "6:10")
                .ScaleMenuItems.Add(0.8, "8:10")
                .ScaleMenuItems.Add(1, "10:10")

                ' Longer ranges show a smaller visible fraction. For 30 days, 720 hours is over
                ' 696, so 0.05 shows about 36 hours at a time. Thresholds are checked from the
                ' largest down. Ranges of 72 hours or fewer show the whole range.
                Select Case DifHorasVal
                    Case Is > 696 : .Scale = 0.05
                    Case Is > 576 : .Scale = 0.1
                    Case Is > 432 : .Scale = 0.2
                    Case Is > 336 : .Scale = 0.3
                    Case Is > 216 : .Scale = 0.4
                    Case Is > 168 : .Scale = 0.5
                    Case Is > 144 : .Scale = 0.6
                    Case Is > 120 : .Scale = 0.7
                    Case Is > 72 : .Scale = 0.8
                    Case Else : .Scale = 1
                End Select

                .Visible = True
                .Size = 8
            End With

            Me.grafFact.ChartArea.AxisX.ScrollBar.Appearance = C1.Win.C1Chart.ScrollBarAppearanceEnum.DoubleRange
            With grafFact.ChartArea.AxisX.ScrollBar
                .ScaleMenuItems.Clear()
                .ScaleMenuItems.Add(0.2, "2:10")
                .ScaleMenuItems.Add(0.4, "4:10")
                .ScaleMenuItems.Add(0.6, "6:10")
                .ScaleMenuItems.Add(0.8, "8:10")
                .ScaleMenuItems.Add(1, "10:10")
                ' These are the same thresholds as for grafVal, so both charts open with the same
                ' visible fraction. Change both blocks together to keep them matched.
                Select Case DifHorasVal
                    Case Is > 696 : .Scale = 0.05
                    Case Is > 576 : .Scale = 0.1
                    Case Is > 432 : .Scale = 0.2
                    Case Is > 336 : .Scale = 0.3
                    Case Is > 216 : .Scale = 0.4
                    Case Is > 168 : .Scale = 0.5
                    Case Is > 144 : .Scale = 0.6
                    Case Is > 120 : .Scale = 0.7
                    Case Is > 72 : .Scale = 0.8
                    Case Else : .Scale = 1
                End Select
                .Visible = True
                .Size = 8
            End With

            Me.grafVal.ChartGroups(0).ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Line
            Me.grafVal.ChartGroups(0).Stacked = False
            Me.grafVal.UseAntiAliasedGraphics = True
            Me.grafVal.UseAntiAliasedText = True
            dataSerieVal1.FitType = C1.Win.C1Chart.FitTypeEnum.LineSegments
            dataSerieVal1.Display = C1.Win.C1Chart.SeriesDisplayEnum.Both

            Me.grafFact.ChartGroups(0).ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Line
            Me.grafFact.ChartGroups(0).Stacked = False
            dataSerieFact3.FitType = C1.Win.C1Chart.FitTypeEnum.LineSegments
            dataSerieFact3.Display = C1.Win.C1Chart.SeriesDisplayEnum.Both

            Me.grafVal.ToolTip.SelectAction = C1.Win.C1Chart.SelectActionEnum.Move
            Me.grafFact.ToolTip.SelectAction = C1.Win.C1Chart.SelectActionEnum.Move
            Me.grafVal.ToolTip.InitialDelay = 0
            Me.grafVal.ToolTip.Enabled = True
            Me.grafFact.ToolTip.InitialDelay = 0
            Me.grafFact.ToolTip.Enabled = True

            Dim sVal As C1.Win.C1Chart.Style = grafVal.Style
            Dim sFact As C1.Win.C1Chart.Style = grafFact.Style
            ' Keeping the default colors for the Legend makes it look very standard so
            ' change the default BackColor to blend with the custom background

            sVal = Me.grafVal.Legend.Style
            ' The legend background is made transparent with no gradient on both charts.
            sVal.BackColor = Color.Transparent
            sVal.GradientStyle = C1.Win.C1Chart.GradientStyleEnum.None
            sFact = Me.grafFact.Legend.Style
            sFact.BackColor = Color.Transparent
            sFact.GradientStyle = C1.Win.C1Chart.GradientStyleEnum.None

            ' Highlighting is set to act on a whole series rather than on single points.
            Me.grafVal.ChartGroups(0).ChartData.HighLight.Activation = C1.Win.C1Chart.HighlightActivationEnum.Series
            Me.grafFact.ChartGroups(0).ChartData.HighLight.Activation = C1.Win.C1Chart.HighlightActivationEnum.Series

        Catch ex As Exception
            ' Any failure in the queries or chart setup is shown here and swallowed. The worker
            ' then finishes without an error, so the completion handler below still runs.
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' This one handler serves three workers. It only copies form-level fields into labels: max and
    ''' min are shown as stored, and averages and totals are rounded to 3 decimals with RoundSys.
    ''' BGSeparadas_DoWork sets none of these fields, so after it the labels keep their previous
    ''' values.
    ''' </summary>
    Private Sub BGActivaReactiva_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BGActivaReactiva.RunWorkerCompleted, BGComparador.RunWorkerCompleted, BGSeparadas.RunWorkerCompleted
        Me.lblActivaMax.Text = ActivaMax & " kWh"
        Me.lblActivaMin.Text = ActivaMin & " kWh"
        Me.lblActivaMed.Text = RoundSys(ActivaMed, 3) & " kWh"
        Me.lblActivaTot.Text = RoundSys(ActivaTot, 3) & " kWh"
        Me.lblReacMax.Text = ReacMax & " kVARh"
        Me.lblReacMin.Text = ReacMin & " kVARh"
        Me.lblReacMed.Text = RoundSys(ReacMed, 3) & " kVARh"
        Me.lblReacTot.Text = RoundSys(ReacTot, 3) & " kVARh"
        Me.lblActivaMaxCom.Text = ActivaMaxCom & " kWh"
        Me.lblActivaMinCom.Text = ActivaMinCom & " kWh"
        Me.lblActivaMedCom.Text = RoundSys(ActivaMedCom, 3) & " kWh"
        Me.lblActivaTotCom.Text = RoundSys(ActivaTotCom, 3) & " kWh"
    End Sub

    Private Sub Primero_Click(sender As Object, e As EventArgs) Handles Primero.Click
        ' On an error the message is shown, and Resume Next continues at the statement after the
        ' failing one. So, for example, a failing cargarAbonado is still followed by
        ' btnVer.PerformClick.
        On Error GoTo L0

        ' While pnlCargandoAbonados is shown, navigation does nothing. An empty dt also does
        ' nothing.
        If pnlCargandoAbonados.Visible Then Exit Sub
        If dt.Rows.Count = 0 Then
            Exit Sub
        End If

        txtAbonado.Text = dt.Rows(0).Item("client")
        ' regActual holds the dt row index of the shown customer. Anterior and Siguiente step from
        ' it, so it must always be set together with txtAbonado.
        regActual = 0
        cargarAbonado()
        btnVer.PerformClick()

        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Ultimo_Click(sender As Object, e As EventArgs) Handles Ultimo.Click
        On Error GoTo L0
        If pnlCargandoAbonados.Visible Then Exit Sub
        If dt.Rows.Count = 0 Then
            Exit Sub
        End If

        txtAbonado.Text = dt.Rows(dt.Rows.Count - 1).Item("client")
        ' The last index is Count - 1. For a table of 50 rows, regActual becomes 49.
        regActual = dt.Rows.Count - 1
        cargarAbonado()
        btnVer.PerformClick()

        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Anterior_Click(sender As Object, e As EventArgs) Handles Anterior.Click
        On Error GoTo L0
        If pnlCargandoAbonados.Visible Then Exit Sub
        If dt.Rows.Count = 0 Then
            Exit Sub
        End If

        ' At the first row, Anterior does nothing; there is no wrap to the end.
        If regActual = 0 Then
            Exit Sub
        End If

        ' The index is decremented before it is read, so it stays within 0 to Count - 1.
        regActual -= 1
        txtAbonado.Text = dt.Rows(regActual).Item("client")
        cargarAbonado()
        btnVer.PerformClick()

        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Siguiente_Click(sender As Object, e As EventArgs) Handles Siguiente.Click
        On Error GoTo L0
        If pnlCargandoAbonados.Visible Then Exit Sub
        If dt.Rows.Count = 0 Then
            Exit Sub
        End If

        ' At the last row, Siguiente does nothing; there is no wrap to the start.
        If regActual = dt.Rows.Count - 1 Then
            Exit Sub
        End If

        regActual += 1
        txtAbonado.Text = dt.Rows(regActual).Item("client")
        cargarAbonado()
        btnVer.PerformClick()

        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Starts an Excel instance through Interop and creates a workbook held in the objLibroExcelLog
    ''' field. It writes each non-empty table through ExportarLogPrevision, then leaves Excel
    ''' visible to the user. This method does not save or close the workbook.
    ''' </summary>
    Private Sub exportaExcel(DataSetExportar As DataSet)
        ''Montamos el libro Excel LOG PREVISION DE CONSUMOS
        If Not DataSetExportar Is Nothing AndAlso DataSetExportar.Tables.Count > 0 Then
            Dim objExcelLog As New Microsoft.Office.Interop.Excel.Application
            objLibroExcelLog = objExcelLog.Workbooks.Add
            ' The previous culture is kept so it can be restored after the sheets are written.
            Dim cultureAnterior As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
            ' While the sheets are written, the thread formats numbers and dates in es-ES.
            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("es-ES")
            Dim i As Integer
            For i = 0 To DataSetExportar.Tables.Count - 1
                If DataSetExportar.Tables(i).Rows.Count > 0 Then
                    ' Sheets are added until the workbook has as many as the DataSet has tables.
                    ' For example, with three non-empty tables and one starting sheet, two Add
                    ' calls bring it to three. An empty table adds no sheet on its turn.
                    If objLibroExcelLog.Worksheets.Count < DataSetExportar.Tables.Count Then
                        objLibroExcelLog.Worksheets.Add()
                    End If
                End If
            Next
            Dim j As Integer
            j = 0
            ' j counts only non-empty tables, so they are written to consecutive positions from 0
            ' with no gap where an empty table was skipped.
            For i = 0 To DataSetExportar.Tables.Count - 1
                If DataSetExportar.Tables(i).Rows.Count > 0 Then
                    ExportarLogPrevision(j, DataSetExportar.Tables(i))
                    j = j + 1
                End If
            Next
            ' The thread's original culture is restored once all tables are written.
            System.Threading.Thread.CurrentThread.CurrentCulture = cultureAnterior
            ' Excel alerts are turned off before the instance is handed to the user.
            objExcelLog.DisplayAlerts = False
            Cursor.Current = Cursors.Arrow
            If Not IO.Directory.Exists(AppPath(True) & "LiquidacionesPassPool\") Then
                IO.Directory.CreateDirectory(AppPath(True) & "LiquidacionesPassPool\")
            End If
            ' Making the Excel instance visible hands the open workbook to the user.
            objExcelLog.Visible = True
        End If

        Exit Sub
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

End Class
