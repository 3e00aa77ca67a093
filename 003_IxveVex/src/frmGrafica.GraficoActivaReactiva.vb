' Loads hourly active and reactive energy for one subscriber and company over a typed date range,
' and draws the readings as two spline series on graficoAct. The query reads table CCH_VAL or
' CCH_FACT, depending on rbVal. Each hour slot in the range is then written into a second table,
' so each hour keeps its own row even when it has no reading. That filled table feeds the maximum,
' minimum, total and average values kept in form fields, and it is also bound as the chart's data
' source. Day dates and midnight gridlines are added as axis value labels, and the number of hours
' sets the starting zoom of the X scrollbar.
Option Explicit On
Imports C1.Win.C1Chart
Partial Public Class frmGrafica
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads txtDesde, txtHasta and txtAbonado with CDate and CInt, so text that does not convert
    ''' throws before any query runs. Results are left in the form fields curva, the Activa/Reac
    ''' statistics and escala.
    ''' </summary>
    Private Sub cargarDatosGraficoAct()

        Dim EtiHor As String = "Horas"
        Dim EtiVer As String = "kWh"
        Dim Desde As Date = CDate(txtDesde.Text)
        Dim Hasta As Date = CDate(txtHasta.Text)
        If rbVal.Checked Then
            curva = "CCH_VAL"
        Else
            curva = "CCH_FACT"
        End If
        Dim Abonado As Integer = CInt(txtAbonado.Text)
        Dim cmdsql As SqlClient.SqlCommand
        ' Values are divided by 1000 and the two reactive increments are summed into one Reactiva
        ' column. The table name is concatenated into the query but can only be one of the two
        ' literals set above, while client, company and dates are passed as parameters.
        cmdsql = New SqlClient.SqlCommand("select (activaeinc/1000) as activaeinc, fechamed, (Reactiva1inc + Reactiva2inc)/1000 as Reactiva from " & curva & " where Cliente = @Cliente and Empresa = @Empresa and fechamed > @Desde and fechamed <= @Hasta order by Fechamed", Datos.dbTM)
        cmdsql.Parameters.AddWithValue("@Cliente", Abonado)
        cmdsql.Parameters.AddWithValue("@Empresa", Datos.CodigoEmpresa)
        cmdsql.Parameters.AddWithValue("@Desde", Desde.Date)
        ' The filter fechamed > Desde and <= Hasta plus one day selects readings stamped from
        ' 01:00 on the first day through 00:00 after the last day. For example, Desde = Hasta = 5
        ' March gives 5 March 01:00 to 6 March 00:00, which is at most 24 readings.
        cmdsql.Parameters.AddWithValue("@Hasta", Hasta.AddDays(1).Date)

        Dim dasql As New SqlClient.SqlDataAdapter(cmdsql)
        Dim dtsql As New DataTable()
        dtsql.Clear()
        dasql.Fill(dtsql)

        Dim PrimeraVez As Boolean = True

        '-------------------------------------------------------------------
        '2) Rellenamos los valores de Horario a 0
        '-------------------------------------------------------------------
        Dim dtHorasVacias As New DataTable
        dtHorasVacias.Clear()
        dtHorasVacias.Columns.Add("activaeinc", Type.GetType("System.Double"))
        dtHorasVacias.Columns.Add("Reactiva", Type.GetType("System.Double"))
        dtHorasVacias.Columns.Add("fechamed", Type.GetType("System.String"))
        dtHorasVacias.Columns.Add("fechamostrar", Type.GetType("System.DateTime"))

        ' Desde round-trips through a string here, so any time typed in txtDesde is kept, whereas
        ' the query used Desde.Date. The slots line up with the query only when the text holds a
        ' date alone.
        Dim fechaInicio As Date = Date.Parse(Desde)
        Dim fechaFin As Date = Date.Parse(Hasta)
        ' Counts hour slots up to midnight after Hasta. For example, 1 to 3 March gives 72. The
        ' loop uses AddHours(1 to cuantas), which matches the query's end-of-hour stamps.
        Dim cuantas As Long = DateAndTime.DateDiff(DateInterval.Hour, fechaInicio, fechaFin.AddDays(1))

        For i = 1 To cuantas
            Dim CH_Incluido As Boolean = False
            ' Searches every query row for each slot, so the cost grows with hours times readings.
            ' Exit For keeps the first match, and a later row with the same stamp is ignored.
            For Each item As DataRow In dtsql.Rows
                If item("fechamed") = fechaInicio.AddHours(i) Then
                    Dim Fila As DataRow = dtHorasVacias.NewRow
                    Fila("Activaeinc") = item("activaeinc")
                    Fila("Reactiva") = item("Reactiva")
                    ' In this table fechamed holds only the two-digit hour, "00" to "23", which is
                    ' the X axis text. The full timestamp goes to fechamostrar for the date
                    ' labels.
                    Fila("fechamed") = Date.Parse(item("fechamed")).Hour.ToString.PadLeft(2, "0"c)
                    Fila("fechamostrar") = Date.Parse(item("fechamed"))
                    dtHorasVacias.Rows.Add(Fila)
                    CH_Incluido = True
                    Exit For
                End If
            Next
            ' An hour with no reading still gets a row, with DBNull values, so row positions stay
            ' one per hour for the axis labels below.
            If Not CH_Incluido Then
                Dim Fila As DataRow = dtHorasVacias.NewRow

                Fila("fechaMed") = fechaInicio.AddHours(i).Hour.ToString.PadLeft(2, "0"c)
                Fila("fechamostrar") = fechaInicio.AddHours(i)
                dtHorasVacias.Rows.Add(Fila)

            End If
        Next



        '----------------------------------------------------------------
        '3) Hacemos la media, el maximo y el minimo para cada concepto
        '----------------------------------------------------------------
        ActivaMax = 0
        ActivaMin = 0
        ReacMax = 0
        ReacMin = 0
        ActivaMed = 0
        ActivaTot = 0
        NActiva = 0
        ReacMed = 0
        ReacTot = 0
        NReac = 0

        For i As Integer = 0 To dtHorasVacias.Rows.Count - 1

            ' Seeds the maximum and minimum from the first non-null value of each column
            ' separately, since either column may be null in early rows. Seeding with zero would
            ' give a minimum of 0 whenever all readings are positive.
            If NActiva = 0 OrElse NReac = 0 Then
                If NActiva = 0 AndAlso Not IsDBNull((dtHorasVacias.Rows(i).Item("activaeinc"))) Then
                    ActivaMax = dtHorasVacias.Rows(i).Item("activaeinc")
                    ActivaMin = dtHorasVacias.Rows(i).Item("activaeinc")
                End If
                If NReac = 0 AndAlso Not IsDBNull((dtHorasVacias.Rows(i).Item("Reactiva"))) Then
                    ReacMax = dtHorasVacias.Rows(i).Item("Reactiva")
                    ReacMin = dtHorasVacias.Rows(i).Item("Reactiva")
                End If

            End If
            ' Only non-null hours add to the totals and counts, so averages cover hours with
            ' readings rather than all slots. For example, 24 slots with 20 readings summing to 40
            ' give ActivaMed = 2.
            If Not IsDBNull(dtHorasVacias.Rows(i).Item("activaeinc")) Then
                If dtHorasVacias.Rows(i).Item("activaeinc") > ActivaMax Then
                    ActivaMax = dtHorasVacias.Rows(i).Item("activaeinc")
                End If
                If dtHorasVacias.Rows(i).Item("activaeinc") < ActivaMin Then
                    ActivaMin = dtHorasVacias.Rows(i).Item("activaeinc")
                End If
                ActivaTot += dtHorasVacias.Rows(i).Item("activaeinc")
                NActiva += 1
            End If

            If Not IsDBNull((dtHorasVacias.Rows(i).Item("Reactiva"))) Then
                If dtHorasVacias.Rows(i).Item("Reactiva") > ReacMax Then
                    ReacMax = dtHorasVacias.Rows(i).Item("Reactiva")
                End If
                If dtHorasVacias.Rows(i).Item("Reactiva") < ReacMin Then
                    ReacMin = dtHorasVacias.Rows(i).Item("Reactiva")
                End If
                ReacTot += dtHorasVacias.Rows(i).Item("Reactiva")
                NReac += 1
            End If

        Next
        ActivaMed = ActivaTot / NActiva
        ReacMed = ReacTot / NReac


        '----------------------------------------------------------------
        '4) Pasamos los datos del DataTable a la Grafica
        '----------------------------------------------------------------
        graficoAct.DataSource = Nothing
        ' Unbinding before binding detaches the chart from the table of an earlier load.
        graficoAct.DataSource = dtHorasVacias

        Dim Series As ChartDataSeriesCollection = graficoAct.ChartGroups(0).ChartData.SeriesList
        ' Clearing the collection stops repeated loads from stacking extra series. Serie1 becomes
        ' the first series (active energy) and Serie2 the second (reactive energy).
        Series.Clear()
        Dim Serie1 As ChartDataSeries = Series.AddNewSeries
        Serie1.TooltipText = "Activa ({#YVAL})"
        Serie1.Label = "Activa"
        Serie1.DataLabel.Visible = True
        Serie1.DataLabel.Offset = -2
        Serie1.DataLabel.Compass = C1.Win.C1Chart.LabelCompassEnum.North
        Serie1.FillStyle.Alpha = 100
        Serie1.LineStyle.Color = Color.Orange
        Serie1.LineStyle.Thickness = 2
        Serie1.SymbolStyle.Size = 3
        Serie1.SymbolStyle.Color = Color.OrangeRed
        Serie1.SymbolStyle.OutlineColor = Color.Red

        Dim Serie2 As ChartDataSeries = Series.AddNewSeries
        Serie2.TooltipText = "Reactiva ({#YVAL})"
        Serie2.Label = "Reactiva"
        Serie2.DataLabel.Visible = True
        Serie2.DataLabel.Offset = -2
        Serie2.DataLabel.Compass = C1.Win.C1Chart.LabelCompassEnum.North
        Serie2.FillStyle.Alpha = 100
        Serie2.LineStyle.Color = Color.Blue
        Serie2.SymbolStyle.Size = 3
        Serie2.SymbolStyle.Color = Color.BlueViolet
        Serie2.SymbolStyle.OutlineColor = Color.Violet
        Serie2.LineStyle.Thickness = 2

        ' Both series take the hour text column as X and read their Y values from different
        ' columns of the same rows.
        Serie1.X.DataField = "fechamed"
        Serie1.Y.DataField = "activaeinc"

        Serie2.X.DataField = "fechamed"
        Serie2.Y.DataField = "Reactiva"

        Serie1.FitType = C1.Win.C1Chart.FitTypeEnum.Spline
        Serie1.Display = C1.Win.C1Chart.SeriesDisplayEnum.Show

        Serie2.FitType = C1.Win.C1Chart.FitTypeEnum.Spline
        Serie2.Display = C1.Win.C1Chart.SeriesDisplayEnum.Show

        ' With ValueLabels, the X axis shows only the labels added in the loop below.
        graficoAct.ChartArea.AxisX.AnnoMethod = C1.Win.C1Chart.AnnotationMethodEnum.ValueLabels

        ' PosicionDia counts rows from zero, so each label's NumericValue is the index of the hour
        ' row it marks.
        Dim PosicionDia As Integer = 0

        For Each item As DataRow In dtHorasVacias.Rows
            ' The noon row gets the date text, and the leading newline pushes the date onto a
            ' second line.
            If Date.Parse(item("fechamostrar")).Hour = 12 Then

                Dim snewLabel1 As C1.Win.C1Chart.ValueLabel = graficoAct.ChartArea.AxisX.ValueLabels.AddNewLabel()
                snewLabel1.Appearance = ValueLabelAppearanceEnum.Pin
                snewLabel1.MarkerSize = 0
                snewLabel1.Color = Color.Black
                snewLabel1.Text = vbNewLine & Date.Parse(item("fechamostrar")).ToShortDateString
                snewLabel1.NumericValue = PosicionDia
                snewLabel1.GridLine = False


            End If
            ' The midnight row gets no text, only a gridline, which marks each day boundary.
            If Date.Parse(item("fechamostrar")).Hour = 0 Then
                Dim NewLabel2 As C1.Win.C1Chart.ValueLabel = graficoAct.ChartArea.AxisX.ValueLabels.AddNewLabel()
                NewLabel2.Appearance = ValueLabelAppearanceEnum.Pin
                NewLabel2.MarkerSize = 0
                NewLabel2.Color = Color.Black
                NewLabel2.NumericValue = PosicionDia
                NewLabel2.GridLine = True

            End If
            PosicionDia += 1

        Next

        With graficoAct.ChartArea.AxisX.ScrollBar

            ' These entries offer fixed fractions of the range for the scrollbar's scale menu.
            .ScaleMenuItems.Clear()
            .ScaleMenuItems.Add(0.2, "2:10")
            .ScaleMenuItems.Add(0.4, "4:10")
            .ScaleMenuItems.Add(0.6, "6:10")
            .ScaleMenuItems.Add(0.8, "8:10")
            .ScaleMenuItems.Add(1.0, "10:10")

            ' Longer ranges start more zoomed in. For example, 168 hours (7 days) falls under >
            ' 144 and gets 0.6. At 72 hours or fewer the whole range is shown at 1.0.
            Select Case cuantas
                ' A 31-day range is 744 hours, which is over 696, so it starts at 0.05.
                Case Is > 696
                    .Scale = 0.05
                Case Is > 576
                    .Scale = 0.1
                Case Is > 432
                    .Scale = 0.2
                Case Is > 336
                    .Scale = 0.3
                Case Is > 216
                    .Scale = 0.4
                Case Is > 168
                    .Scale = 0.5
                Case Is > 144
                    .Scale = 0.6

                Case Is > 120
                    .Scale = 0.7

                Case Is > 72
                    .Scale = 0.8
                Case Else
                    .Scale = 1.0
            End Select
            .Visible = True
            ' This keeps the scale actually applied.
            escala = .Scale

        End With

        ' With an XY plot that is not stacked, both series are drawn independently against one Y
        ' axis.
        graficoAct.ChartGroups(0).ChartType = C1.Win.C1Chart.Chart2DTypeEnum.XYPlot
        graficoAct.ChartGroups(0).Stacked = False

        graficoAct.UseAntiAliasedGraphics = True
        graficoAct.UseAntiAliasedText = True

        ' Tooltips appear with no delay when the pointer is over a point, using the {#YVAL} text
        ' set on each series.
        graficoAct.ToolTip.SelectAction = C1.Win.C1Chart.SelectActionEnum.OnOverData
        graficoAct.ToolTip.InitialDelay = 0 ' 00:00:00
        graficoAct.ToolTip.Enabled = True

        graficoAct.Legend.Visible = True
        With graficoAct.Style
            With graficoAct.Legend.Style
                .BackColor = Color.Transparent
                .GradientStyle = C1.Win.C1Chart.GradientStyleEnum.None
            End With
        End With


    End Sub

End Class
