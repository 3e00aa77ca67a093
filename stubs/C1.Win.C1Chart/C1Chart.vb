' Stand-in for the ComponentOne chart control (C1.Win.C1Chart.C1Chart). Written from IxveVex's callers: it keeps
' the series, labels and styles it is given and draws the series of its DataSource as simple lines or bars.
Imports System.Drawing.Drawing2D

Namespace C1.Win.C1Chart

    Public Class C1Chart
        Inherits UserControl
        Implements System.ComponentModel.ISupportInitialize

        Private _area As ChartArea
        Private _groups As ChartGroupsCollection
        Private _legend As ChartLegend
        Private _style As Style
        Private _toolTip As ChartToolTip
        Private _dataSource As Object
        Private _repaint As Boolean = True
        Private _initializing As Boolean

        Public Sub New()
            DoubleBuffered = True
            ResizeRedraw = True
            CreateParts()
        End Sub

        Private Sub CreateParts()
            _area = New ChartArea
            Dim groups As New List(Of ChartGroup) From {New ChartGroup, New ChartGroup}
            For Each g As ChartGroup In groups
                g.ChartData.SeriesList.Owner = Me
            Next
            _groups = New ChartGroupsCollection(groups)
            _legend = New ChartLegend
            _style = New Style
            _toolTip = New ChartToolTip
        End Sub

        ''' <summary>Saved designer layout; kept as given.</summary>
        <System.ComponentModel.Browsable(False)>
        Public Property PropBag As String

        <System.ComponentModel.Browsable(False)>
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                DataChanged()
            End Set
        End Property

        Public Property ColorGeneration As ColorGeneration
        Public Property UseAntiAliasedGraphics As Boolean
        ''' <summary>
        ''' UseAntiAliasedText is stored but never read in this stub, so text keeps the control's
        ''' default rendering, whereas the library draws anti-aliased text when it is set.
        ''' </summary>
        Public Property UseAntiAliasedText As Boolean

        ''' <summary>False holds drawing back until it is set True again.</summary>
        Public Property Repaint As Boolean
            Get
                Return _repaint
            End Get
            Set(value As Boolean)
                _repaint = value
                DataChanged()
            End Set
        End Property

        Public ReadOnly Property ChartArea As ChartArea
            Get
                Return _area
            End Get
        End Property

        Public ReadOnly Property ChartGroups As ChartGroupsCollection
            Get
                Return _groups
            End Get
        End Property

        Public ReadOnly Property Legend As ChartLegend
            Get
                Return _legend
            End Get
        End Property

        Public ReadOnly Property Style As Style
            Get
                Return _style
            End Get
        End Property

        ''' <summary>
        ''' The tool tip settings are only kept here; this stub shows no tool tips, while the
        ''' library shows them over the chart when Enabled is set.
        ''' </summary>
        Public ReadOnly Property ToolTip As ChartToolTip
            Get
                Return _toolTip
            End Get
        End Property

        ''' <summary>Back to an empty chart: no data, series, labels or styles.</summary>
        Public Sub Reset()
            CreateParts()
            _dataSource = Nothing
            DataChanged()
        End Sub

        ''' <summary>Lets the user change the chart type of the first group.</summary>
        Public Sub ShowWizard()
            Using f As New Form, grid As New PropertyGrid
                f.Text = Name
                f.StartPosition = FormStartPosition.CenterParent
                f.Size = New Size(360, 300)
                grid.Dock = DockStyle.Fill
                ' This stub offers only a property grid on the first chart group, where the
                ' library's ShowWizard opens its multi-page chart wizard for the whole chart.
                grid.SelectedObject = _groups(0)
                f.Controls.Add(grid)
                f.ShowDialog(Me)
            End Using
            DataChanged()
        End Sub

        ''' <summary>Prints the chart drawn into area on one page.</summary>
        Public Sub PrintChart(printScale As PrintScaleEnum, area As Rectangle, pageSettings As System.Drawing.Printing.PageSettings)
            ' printScale is never used by this stub, so the chart is drawn at the size of area
            ' with no scaling, unlike the library, whose ScaleToFit scales it to the page.
            Using doc As New System.Drawing.Printing.PrintDocument
                doc.DefaultPageSettings = pageSettings
                AddHandler doc.PrintPage, Sub(s As Object, e As System.Drawing.Printing.PrintPageEventArgs)
                                              Render(e.Graphics, area)
                                          End Sub
                doc.Print()
            End Using
        End Sub

        Friend Sub DataChanged()
            If _initializing OrElse Not IsHandleCreated Then Return
            If InvokeRequired Then
                BeginInvoke(New MethodInvoker(AddressOf Invalidate))
            Else
                Invalidate()
            End If
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            _initializing = False
            DataChanged()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Not _repaint Then Return
            Try
                Render(e.Graphics, ClientRectangle)
            Catch ex As InvalidOperationException
                ' The data is being changed by another thread; the change asks for a new paint.
            Catch ex As ArgumentException
            End Try
        End Sub

        Private Function SourceTable() As DataTable
            If TypeOf _dataSource Is DataTable Then Return DirectCast(_dataSource, DataTable)
            If TypeOf _dataSource Is DataView Then Return DirectCast(_dataSource, DataView).ToTable()
            If TypeOf _dataSource Is DataSet AndAlso DirectCast(_dataSource, DataSet).Tables.Count > 0 Then Return DirectCast(_dataSource, DataSet).Tables(0)
            Return Nothing
        End Function

        ''' <summary>The points of a series: X is the row position unless the X column holds numbers; NaN Y = no value.</summary>
        Private Function SeriesPoints(table As DataTable, s As ChartDataSeries) As List(Of PointF)
            Dim pts As New List(Of PointF)
            If table Is Nothing OrElse Not table.Columns.Contains(s.Y.DataField) Then Return pts
            Dim xCol As DataColumn = If(table.Columns.Contains(s.X.DataField), table.Columns(s.X.DataField), Nothing)
            Dim xNumeric As Boolean = xCol IsNot Nothing AndAlso xCol.DataType IsNot GetType(String) AndAlso xCol.DataType IsNot GetType(Date)
            For i As Integer = 0 To table.Rows.Count - 1
                Dim row As DataRow = table.Rows(i)
                Dim yv As Object = row(s.Y.DataField)
                Dim xv As Single = i
                If xNumeric AndAlso Not IsDBNull(row(xCol)) Then xv = CSng(row(xCol))
                pts.Add(New PointF(xv, If(IsDBNull(yv) OrElse Not IsNumeric(yv), Single.NaN, CSng(yv))))
            Next
            Return pts
        End Function

        Private Function SeriesColor(index As Integer, s As ChartDataSeries) As Color
            If s.LineStyle.Color <> Color.Empty Then Return s.LineStyle.Color
            Dim palette As Color() = If(ColorGeneration = ColorGeneration.ColorGenDark,
                New Color() {Color.DarkBlue, Color.DarkRed, Color.DarkGreen, Color.DarkOrange, Color.Indigo},
                New Color() {Color.Blue, Color.Red, Color.Green, Color.Orange, Color.Purple})
            Return palette(index Mod palette.Length)
        End Function

        ''' <summary>Draws axes, value labels, the visible series of the first group, marked points and legend.</summary>
        Private Sub Render(g As Graphics, bounds As Rectangle)
            g.SmoothingMode = If(UseAntiAliasedGraphics, SmoothingMode.AntiAlias, SmoothingMode.Default)
            ' Only the first chart group is drawn in this stub; the library also draws the second
            ' group, against the Y2 axis.
            Dim group As ChartGroup = _groups(0)
            Dim table As DataTable = SourceTable()
            Dim series As New List(Of ChartDataSeries)(group.ChartData.SeriesList)
            Dim points As New List(Of List(Of PointF))
            For Each s As ChartDataSeries In series
                points.Add(SeriesPoints(table, s))
            Next

            Dim legendWidth As Integer = If(_legend.Visible, 110, 0)
            Dim plot As New Rectangle(bounds.X + 60, bounds.Y + 10, bounds.Width - 75 - legendWidth, bounds.Height - 55)
            If plot.Width <= 0 OrElse plot.Height <= 0 Then Return
            If _area.Style.BackColor <> Color.Empty Then
                Using b As New SolidBrush(_area.Style.BackColor)
                    g.FillRectangle(b, plot)
                End Using
            End If

            ' Ranges: the axis limits where set, otherwise the data's.
            Dim xMin As Double = Double.MaxValue, xMax As Double = Double.MinValue
            Dim yMin As Double = Double.MaxValue, yMax As Double = Double.MinValue
            For Each pts As List(Of PointF) In points
                For Each p As PointF In pts
                    xMin = Math.Min(xMin, p.X) : xMax = Math.Max(xMax, p.X)
                    If Not Single.IsNaN(p.Y) Then yMin = Math.Min(yMin, p.Y) : yMax = Math.Max(yMax, p.Y)
                Next
            Next
            ' The axis scroll bar is never drawn in this stub; its Min, Max and Scale only narrow
            ' the plotted range, while the library shows a scroll bar on the axis when Visible is
            ' set.
            If Not Double.IsNaN(_area.AxisX.ScrollBar.Min) Then xMin = _area.AxisX.ScrollBar.Min
            If Not Double.IsNaN(_area.AxisX.ScrollBar.Max) Then xMax = _area.AxisX.ScrollBar.Max
            If Not Double.IsNaN(_area.AxisX.Min) Then xMin = _area.AxisX.Min
            If Not Double.IsNaN(_area.AxisX.Max) Then xMax = _area.AxisX.Max
            If Not Double.IsNaN(_area.AxisY.Min) Then yMin = _area.AxisY.Min
            If Not Double.IsNaN(_area.AxisY.Max) Then yMax = _area.AxisY.Max
            If xMin > xMax Then xMin = 0 : xMax = 1
            If yMin > yMax Then yMin = 0 : yMax = 1
            If group.ChartType = Chart2DTypeEnum.Bar Then xMin -= 0.5 : xMax += 0.5
            Dim scale As Double = _area.AxisX.ScrollBar.Scale
            If scale > 0 AndAlso scale < 1 Then xMax = xMin + (xMax - xMin) * scale
            If xMax = xMin Then xMax = xMin + 1
            If yMax = yMin Then yMax = yMin + 1
            Dim toX = Function(x As Double) CSng(plot.Left + (x - xMin) / (xMax - xMin) * plot.Width)
            Dim toY = Function(y As Double) CSng(plot.Bottom - (y - yMin) / (yMax - yMin) * plot.Height)

            Dim textBrush As New SolidBrush(ForeColor)
            Try
                g.DrawRectangle(Pens.Gray, plot)
                ' Y axis: five steps, with grid lines when asked for.
                For i As Integer = 0 To 5
                    Dim v As Double = yMin + (yMax - yMin) * i / 5
                    Dim y As Single = toY(v)
                    If _area.AxisY.GridMajor.Visible Then g.DrawLine(Pens.LightGray, plot.Left, y, plot.Right, y)
                    g.DrawString(v.ToString("G4"), Font, textBrush, bounds.X + 2, y - Font.Height \ 2)
                Next
                ' X axis: the value labels when the axis is annotated by them, otherwise five steps.
                If _area.AxisX.AnnoMethod = AnnotationMethodEnum.ValueLabels Then
                    For Each vl As ValueLabel In _area.AxisX.ValueLabels
                        If vl.NumericValue < xMin OrElse vl.NumericValue > xMax Then Continue For
                        Dim x As Single = toX(vl.NumericValue)
                        If vl.GridLine Then
                            Using p As New Pen(vl.Color)
                                g.DrawLine(p, x, plot.Top, x, plot.Bottom)
                            End Using
                        End If
                        Using b As New SolidBrush(vl.Color)
                            g.DrawString(vl.Text.TrimStart(ChrW(13), ChrW(10)), Font, b, x - g.MeasureString(vl.Text.Trim(), Font).Width / 2, plot.Bottom + 2)
                        End Using
                    Next
                ElseIf series.Count > 0 AndAlso table IsNot Nothing AndAlso table.Columns.Contains(series(0).X.DataField) AndAlso
                       (table.Columns(series(0).X.DataField).DataType Is GetType(String) OrElse table.Columns(series(0).X.DataField).DataType Is GetType(Date)) Then
                    ' Text or date X values: each row's value under its position, thinned out so they don't overlap.
                    Dim stepRows As Integer = Math.Max(1, CInt(Math.Ceiling(table.Rows.Count / Math.Max(1, plot.Width / 70))))
                    For i As Integer = 0 To table.Rows.Count - 1 Step stepRows
                        If i < xMin OrElse i > xMax Then Continue For
                        Dim text As String = Convert.ToString(table.Rows(i)(series(0).X.DataField))
                        g.DrawString(text, Font, textBrush, toX(i) - g.MeasureString(text, Font).Width / 2, plot.Bottom + 2)
                    Next
                Else
                    For i As Integer = 0 To 5
                        Dim v As Double = xMin + (xMax - xMin) * i / 5
                        Dim x As Single = toX(v)
                        If _area.AxisX.GridMajor.Visible Then g.DrawLine(Pens.LightGray, x, plot.Top, x, plot.Bottom)
                        g.DrawString(v.ToString("G4"), Font, textBrush, x - 10, plot.Bottom + 2)
                    Next
                End If
                Dim sf As New StringFormat With {.Alignment = StringAlignment.Center}
                g.DrawString(_area.AxisX.Text, Font, textBrush, New RectangleF(plot.Left, bounds.Bottom - Font.Height - 2, plot.Width, Font.Height + 2), sf)
                Dim state As GraphicsState = g.Save()
                g.TranslateTransform(bounds.X + 38, plot.Bottom)
                g.RotateTransform(-90)
                g.DrawString(_area.AxisY.Text, Font, textBrush, New RectangleF(0, 0, plot.Height, Font.Height + 2), sf)
                g.Restore(state)

                Dim oldClip As Region = g.Clip
                g.SetClip(plot)
                For si As Integer = 0 To series.Count - 1
                    Dim s As ChartDataSeries = series(si)
                    If s.Display = SeriesDisplayEnum.Hide Then Continue For
                    Dim color As Color = SeriesColor(si, s)
                    ' LineStyle.Pattern and FitType are ignored here: every series is drawn with a
                    ' solid pen in straight segments, where the library draws dashed patterns and
                    ' spline fits.
                    Using pen As New Pen(color, Math.Max(1, s.LineStyle.Thickness)), brush As New SolidBrush(color)
                        Dim previous As PointF = PointF.Empty
                        Dim hasPrevious As Boolean = False
                        For Each p As PointF In points(si)
                            If Single.IsNaN(p.Y) Then hasPrevious = False : Continue For
                            Dim pt As New PointF(toX(p.X), toY(p.Y))
                            ' Bars of a Stacked group are still placed side by side in this stub,
                            ' and Area charts fall through to the line branch without the fill the
                            ' library gives them.
                            If group.ChartType = Chart2DTypeEnum.Bar Then
                                Dim w As Single = Math.Max(1.0F, CSng(plot.Width / (xMax - xMin) * 0.8 / series.Count))
                                Dim x0 As Single = toX(p.X - 0.4) + w * si
                                Dim y0 As Single = toY(Math.Max(0, yMin))
                                g.FillRectangle(brush, x0, Math.Min(pt.Y, y0), w, Math.Abs(y0 - pt.Y))
                            Else
                                If hasPrevious Then
                                    If group.ChartType = Chart2DTypeEnum.Step Then
                                        g.DrawLine(pen, previous.X, previous.Y, pt.X, previous.Y)
                                        g.DrawLine(pen, pt.X, previous.Y, pt.X, pt.Y)
                                    Else
                                        g.DrawLine(pen, previous, pt)
                                    End If
                                End If
                                If s.SymbolStyle.Size > 0 Then
                                    Dim r As Single = s.SymbolStyle.Size / 2.0F
                                    g.FillRectangle(brush, pt.X - r, pt.Y - r, 2 * r, 2 * r)
                                End If
                                If s.DataLabel.Visible Then g.DrawString(p.Y.ToString("G4"), Font, brush, pt.X, pt.Y - Font.Height)
                            End If
                            previous = pt
                            hasPrevious = True
                        Next
                    End Using
                Next

                ' Marked points: the highest or lowest value of the series a point style names.
                For Each ps As PointStyle In group.ChartData.PointStylesList
                    If ps.Selection = PointStyleSelectionEnum.None OrElse ps.SeriesIndex < 0 OrElse ps.SeriesIndex >= series.Count Then Continue For
                    If series(ps.SeriesIndex).Display = SeriesDisplayEnum.Hide Then Continue For
                    Dim wantMax As Boolean = ps.Selection = PointStyleSelectionEnum.Max OrElse ps.Selection = PointStyleSelectionEnum.SeriesMaxY
                    Dim found As PointF = PointF.Empty
                    Dim any As Boolean = False
                    For Each p As PointF In points(ps.SeriesIndex)
                        If Single.IsNaN(p.Y) Then Continue For
                        If Not any OrElse (wantMax AndAlso p.Y > found.Y) OrElse (Not wantMax AndAlso p.Y < found.Y) Then found = p : any = True
                    Next
                    If Not any Then Continue For
                    Dim r As Single = Math.Max(2, ps.SymbolStyle.Size) / 2.0F
                    Dim rect As New RectangleF(toX(found.X) - r, toY(found.Y) - r, 2 * r, 2 * r)
                    Using b As New SolidBrush(If(ps.SymbolStyle.Color = Color.Empty, Color.White, ps.SymbolStyle.Color)),
                          p As New Pen(If(ps.SymbolStyle.OutlineColor = Color.Empty, Color.Black, ps.SymbolStyle.OutlineColor), ps.SymbolStyle.OutlineWidth)
                        g.FillEllipse(b, rect)
                        g.DrawEllipse(p, rect)
                    End Using
                Next
                g.Clip = oldClip

                If _legend.Visible Then
                    Dim ly As Single = plot.Top
                    For si As Integer = 0 To series.Count - 1
                        If series(si).Display = SeriesDisplayEnum.Hide Then Continue For
                        Using b As New SolidBrush(SeriesColor(si, series(si)))
                            g.FillRectangle(b, plot.Right + 10, ly + 3, 10, 10)
                        End Using
                        g.DrawString(series(si).Label, Font, textBrush, plot.Right + 24, ly)
                        ly += Font.Height + 4
                    Next
                End If
            Finally
                textBrush.Dispose()
            End Try
        End Sub

    End Class

End Namespace
