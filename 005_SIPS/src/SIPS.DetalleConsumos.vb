' Builds ordered lists of meter readings and handles part of this form's UI. The shared generic
' ordenaConsumos copies any list of objects into a DataTable by reflection, sorts it by end date,
' repairs start dates and turns the rows back into Lectura objects. getConsumos reads one supply
' code's cells from the Hypertable table "Consumos" and builds one Lectura per column qualifier,
' filling each field from the cell's column family. The remaining handlers open the row detail
' from a button, select the row under a right-click before showing the grid's context menu, and
' hide the detail panels.
Imports System.Data.OleDb
Imports C1.C1Excel
Imports Hypertable
Imports Hypertable.Thrift
Imports System.Security.Cryptography
Imports System.Text
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.Reflection

Partial Public Class SIPS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Accepts any list whose elements expose public properties named exactly like the 22 columns
    ''' below. Returns a Consumos whose readings are sorted by fechaFin, with suspicious start dates
    ''' replaced by the previous reading's end date.
    ''' </summary>
    Public Shared Function ordenaConsumos(Of T)(ByVal list As IList(Of T)) As Consumos
        ' Any failing statement shows a message box and execution resumes at the statement after
        ' it, so the function can still return a partly filled result.
        On error goto errormanager
        Dim dtCReal As New DataTable
        ' An empty input returns a Consumos with an empty, non-null lecturas list, so callers can
        ' iterate it without a null check.
        If list.Any = False Then
            Dim datosConsumo As New Consumos
            datosConsumo.lecturas = New List(Of Lectura)
            Return datosConsumo
        End If

        ' Column names double as property names: the loop below looks each one up on the element
        ' by the column's Caption, which equals its name here.
        dtCReal.Columns.Add("CUPS", System.Type.GetType("System.String"))
        dtCReal.Columns.Add("fechaInicio", System.Type.GetType("System.DateTime"))
        dtCReal.Columns.Add("fechaFin", System.Type.GetType("System.DateTime"))
        dtCReal.Columns.Add("codigoTarifaATR", System.Type.GetType("System.String"))
        dtCReal.Columns.Add("activa1", System.Type.GetType("System.Double"))
        dtCReal.Columns.Add("activa2", System.Type.GetType("System.Double"))
        dtCReal.Columns.Add("activa3", System.Type.GetType("System.Double"))
        dtCReal.Columns.Add("activa4", System.Type.GetType("System.Double"))
        dtCReal.Columns.Add("activa5", System.Type.GetType("System.Double"))
        dtCReal.Columns.Add("activa6", System.Type.GetType("System.Double"))
        dtCReal.Columns.Add("reactiva1", System.Type.GetType("System.Double"))
        dtCReal.Columns.Add("reactiva2", System.Type.GetType("System.Double"))
        dtCReal.Columns.Add("reactiva3", System.Type.GetType("System.Double"))
        dtCReal.Columns.Add("reactiva4", System.Type.GetType("System.Double"))
        dtCReal.Columns.Add("reactiva5", System.Type.GetType("System.Double"))
        dtCReal.Columns.Add("reactiva6", System.Type.GetType("System.Double"))
        dtCReal.Columns.Add("potencia1", System.Type.GetType("System.Double"))
        dtCReal.Columns.Add("potencia2", System.Type.GetType("System.Double"))
        dtCReal.Columns.Add("potencia3", System.Type.GetType("System.Double"))
        dtCReal.Columns.Add("potencia4", System.Type.GetType("System.Double"))
        dtCReal.Columns.Add("potencia5", System.Type.GetType("System.Double"))
        dtCReal.Columns.Add("potencia6", System.Type.GetType("System.Double"))

        For Each e As T In list
            Dim Row As DataRow = dtCReal.NewRow()
            For Each c As DataColumn In dtCReal.Columns
                ' GetProperty is resolved on the element's runtime type, so T may be a base type
                ' as long as each element has every column's property.
                Dim pInfo As PropertyInfo = e.GetType().GetProperty(c.Caption)

                ' Both a null property and one whose text is empty become DBNull, so later steps
                ' only need to test for an empty ToString.
                If pInfo.GetValue(e, Nothing) Is Nothing = False Then
                    If pInfo.GetValue(e, Nothing).ToString <> "" Then
                        Row(c.Caption) = pInfo.GetValue(e, Nothing)
                    Else
                        Row(c.Caption) = DBNull.Value
                    End If
                Else
                    Row(c.Caption) = DBNull.Value
                End If
            Next
            dtCReal.Rows.Add(Row)
        Next

        ' ordena los datos por el fichero de forma correlativa por fecha
        Dim dvCR As New DataView(dtCReal)
        ' ToTable copies the sorted view into a new table, so the start-date edits below change
        ' dtCR and leave dtCReal untouched.
        dvCR.Sort = "fechaFin ASC"
        Dim dtCR As DataTable = dvCR.ToTable

        ' Rows are checked from index 1, because each row is compared with the one before it. A
        ' start date is replaced by the previous row's end date when another checked row already
        ' used it, or when it lies more than two months before its own end date. Example: row 1
        ' spans 01/01 to 01/02 and row 2 spans 01/01 to 01/03, so row 2 gets start 01/02.
        If dtCR.Rows.Count > 1 Then
            Dim fechasInicio As New List(Of Date)
            For i = 1 To dtCR.Rows.Count - 1
                If Not IsDBNull(dtCR.Rows(i)("fechaInicio")) Then
                    ' DateDiff with DateInterval.Month counts calendar month boundaries crossed,
                    ' not elapsed days. For example, 31 January to 1 April gives 3, which exceeds
                    ' 2 and triggers the replacement.
                    If fechasInicio.Contains(CDate(dtCR.Rows(i)("fechaInicio"))) Or DateDiff(DateInterval.Month, CDate(dtCR.Rows(i)("fechaInicio")), CDate(dtCR.Rows(i)("fechaFin"))) > 2 Then
                        If Not IsDBNull(dtCR.Rows(i - 1)("fechaFin")) Then
                            ' The replacement start date is recorded, so a later row with the same
                            ' start is also moved. If the previous end date is null, the row keeps
                            ' its start and that start is not recorded.
                            dtCR.Rows(i)("fechaInicio") = dtCR.Rows(i - 1)("fechaFin")
                            fechasInicio.Add(CDate(dtCR.Rows(i)("fechaInicio")))
                        End If
                    Else
                        fechasInicio.Add(CDate(dtCR.Rows(i)("fechaInicio")))
                    End If
                End If
            Next
        End If

        Dim datosConsumo2 As New Consumos
        datosConsumo2.lecturas = New List(Of Lectura)
        For Each rowCR As DataRow In dtCR.Rows
            Dim q1 As New Lectura
            ' A row is dropped only when both dates are missing. A row with just one date is kept,
            ' and the missing one becomes an empty string.
            If rowCR("fechaInicio").ToString = "" And rowCR("fechaFin").ToString = "" Then
                Continue For
            Else
                q1.CUPS = rowCR("CUPS").ToString
                ' The date's ToString uses the current culture. Keeping the text before the first
                ' space drops the time part, e.g. "05/03/2023 0:00:00" becomes "05/03/2023".
                q1.fechaInicio = rowCR("fechaInicio").ToString.Split(" ")(0)
                q1.fechaFin = rowCR("fechaFin").ToString.Split(" ")(0)
                q1.codigoTarifaATR = rowCR("codigoTarifaATR").ToString
                ' A missing numeric value becomes 0.0, so every reading returned has all 18 energy
                ' and power fields set.
                q1.activa1 = IIf(rowCR("activa1").ToString = "", 0.0, rowCR("activa1"))
                q1.activa2 = IIf(rowCR("activa2").ToString = "", 0.0, rowCR("activa2"))
                q1.activa3 = IIf(rowCR("activa3").ToString = "", 0.0, rowCR("activa3"))
                q1.activa4 = IIf(rowCR("activa4").ToString = "", 0.0, rowCR("activa4"))
                q1.activa5 = IIf(rowCR("activa5").ToString = "", 0.0, rowCR("activa5"))
                q1.activa6 = IIf(rowCR("activa6").ToString = "", 0.0, rowCR("activa6"))
                q1.reactiva1 = IIf(rowCR("reactiva1").ToString = "", 0.0, rowCR("reactiva1"))
                q1.reactiva2 = IIf(rowCR("reactiva2").ToString = "", 0.0, rowCR("reactiva2"))
                q1.reactiva3 = IIf(rowCR("reactiva3").ToString = "", 0.0, rowCR("reactiva3"))
                q1.reactiva4 = IIf(rowCR("reactiva4").ToString = "", 0.0, rowCR("reactiva4"))
                q1.reactiva5 = IIf(rowCR("reactiva5").ToString = "", 0.0, rowCR("reactiva5"))
                q1.reactiva6 = IIf(rowCR("reactiva6").ToString = "", 0.0, rowCR("reactiva6"))
                q1.potencia1 = IIf(rowCR("potencia1").ToString = "", 0.0, rowCR("potencia1"))
                q1.potencia2 = IIf(rowCR("potencia2").ToString = "", 0.0, rowCR("potencia2"))
                q1.potencia3 = IIf(rowCR("potencia3").ToString = "", 0.0, rowCR("potencia3"))
                q1.potencia4 = IIf(rowCR("potencia4").ToString = "", 0.0, rowCR("potencia4"))
                q1.potencia5 = IIf(rowCR("potencia5").ToString = "", 0.0, rowCR("potencia5"))
                q1.potencia6 = IIf(rowCR("potencia6").ToString = "", 0.0, rowCR("potencia6"))

                datosConsumo2.lecturas.Add(q1)

            End If
        Next

        Return datosConsumo2
        Exit Function

errormanager:
        ' Shows the error text, and Resume Next then continues after the statement that raised it.
        MessageBox.Show(Err.Description, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Resume Next
    End Function

    Private Sub cmdVerDetalle_Click(sender As Object, e As EventArgs) Handles cmdVerDetalle.Click
        ' Reuses the grid's double-click handler, passing Nothing as the event arguments, so that
        ' handler must not depend on them.
        gridDatos_DoubleClick(Me, Nothing)
    End Sub


    Private Sub gridDatos_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles gridDatos.MouseClick
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' RowContaining returns -1 when the click is below the last row or on a header,
                ' and then no menu is shown.
                If gridDatos.RowContaining(e.Y) <> -1 Then
                    ' Moving the bookmark first makes the clicked row current, so the context
                    ' menu's commands act on the row under the cursor.
                    gridDatos.Bookmark = gridDatos.RowBookmark(gridDatos.RowContaining(e.Y))
                    ContextMenu1.Show(gridDatos, New Point(e.X, e.Y))
                End If
            End If

        Catch ex As Exception
            ' Grid errors are only reported, never rethrown, so a failure here cannot end the UI
            ' event loop.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Scans the Consumos table for one supply code and builds one reading per column qualifier.
    ''' The qualifier is used as the reading's end date. Any exception shows a message box and
    ''' returns an empty list.
    ''' </summary>
    Public Function getConsumos(cups As String) As Consumos
        Try
            Dim buscador As New BuscadorLectura
            ' The Hypertable connection must be opened before Client is used to open the
            ' namespace.
            conectarHT()
            Using ns As INamespace = Client.OpenNamespace(Datos.nombreBD)
            Using t As ITable = ns.OpenTable("Consumos")
            Dim l As New Consumos
            l.lecturas = New List(Of Lectura)

            buscador.celda = New Cell
            Dim fecha As String = ""

            Dim scan As New ScanSpec()
            ' The scan is limited to the single row key equal to the supply code, so all cells
            ' returned belong to that code.
            scan.AddRow(cups)
            Using scanner As ITableScanner = t.CreateScanner(scan)

            Dim q As New Lectura
            ' scanner.Next overwrites the same Cell object held by buscador on every call, so
            ' values must be copied out before the next iteration.
            Do While scanner.Next(buscador.celda)

                ' The first cell whose row key does not start with "ES" ends the scan, and the
                ' readings built so far are returned.
                If Not buscador.celda.Key.Row.StartsWith("ES") Then
                    Exit Do
                End If

                ' A new qualifier starts a new group. The first reading matched by buscador.terminaEnFechaCelda is reused;
                ' if none matches, a new reading is added.
                If buscador.celda.Key.ColumnQualifier <> fecha Then

                    If l.lecturas.Count > 0 Then
                        q = l.lecturas.Where(AddressOf buscador.terminaEnFechaCelda).FirstOrDefault
                    Else
                        q = New Lectura
                        q.fechaFin = Datos.strToDate(buscador.celda.Key.ColumnQualifier)
                        q.CUPS = buscador.celda.Key.Row
                        l.lecturas.Add(q)
                    End If

                    If q Is Nothing Then
                        q = New Lectura
                        q.fechaFin = Datos.strToDate(buscador.celda.Key.ColumnQualifier)
                        q.CUPS = buscador.celda.Key.Row
                        l.lecturas.Add(q)
                    End If

                    ' When the previous qualifier converts to a date earlier than this reading's
                    ' end, that date becomes the provisional start. Consecutive qualifiers
                    ' therefore chain readings end to start, and explicit fechaInicio cells below
                    ' can still override it.
                    If q.fechaFin Is Nothing = False AndAlso q.fechaFin <> "" Then
                        Dim fechaInicio As Date
                        If DateTime.TryParse(Datos.strToDate(fecha), fechaInicio) Then
                            If DateTime.Parse(Datos.strToDate(fecha)) < DateTime.Parse(q.fechaFin) Then
                                q.fechaInicio = Datos.strToDate(fecha)
                            End If
                        End If
                    End If


                    ' Later cells with the same qualifier skip the lookup above and keep filling
                    ' the same reading q.
                    fecha = buscador.celda.Key.ColumnQualifier
                End If
                ' A cell without a value is skipped only after the grouping step, so a reading is
                ' still created for a qualifier whose cells are all empty.
                If buscador.celda.Value Is Nothing Then
                    Continue Do
                End If

                ' Explicit date cells take precedence over the dates taken from the qualifier,
                ' since they are applied after the grouping step for the same reading.
                If buscador.celda.Key.ColumnFamily = "fechaInicio" Then
                    q.fechaInicio = Datos.strToDate(System.Text.Encoding.UTF8.GetString(buscador.celda.Value))
                ElseIf buscador.celda.Key.ColumnFamily = "fechaFin" Then
                    q.fechaFin = Datos.strToDate(System.Text.Encoding.UTF8.GetString(buscador.celda.Value))
                ElseIf buscador.celda.Key.ColumnFamily = "codigoTipoLectura" Then
                    ' The reading-type code is not stored raw: its text is passed through getValor
                    ' with "044" and the result is stored.
                    q.codigoTipoLectura = getValor("044", System.Text.Encoding.UTF8.GetString(buscador.celda.Value))
                ElseIf buscador.celda.Key.ColumnFamily = "codigoTarifaATR" Then
                    q.codigoTarifaATR = System.Text.Encoding.UTF8.GetString(buscador.celda.Value)
                Else
                    ' Every numeric family is parsed as a Double in the current culture and
                    ' divided by 1000, e.g. "12500" becomes 12.5. A value that fails to parse
                    ' leaves the field's previous value unchanged.
                    Dim exp As Double = New Double
                    If buscador.celda.Key.ColumnFamily = "activa1" Then
                        If Double.TryParse(System.Text.Encoding.UTF8.GetString(buscador.celda.Value), exp) Then
                            q.activa1 = exp / 1000
                        End If
                    ElseIf buscador.celda.Key.ColumnFamily = "activa2" Then
                        If Double.TryParse(System.Text.Encoding.UTF8.GetString(buscador.celda.Value), exp) Then
                            q.activa2 = exp / 1000
                        End If
                    ElseIf buscador.celda.Key.ColumnFamily = "activa3" Then
                        If Double.TryParse(System.Text.Encoding.UTF8.GetString(buscador.celda.Value), exp) Then
                            q.activa3 = exp / 1000
                        End If
                    ElseIf buscador.celda.Key.ColumnFamily = "activa4" Then
                        If Double.TryParse(System.Text.Encoding.UTF8.GetString(buscador.celda.Value), exp) Then
                            q.activa4 = exp / 1000
                        End If
                    ElseIf buscador.celda.Key.ColumnFamily = "activa5" Then
                        If Double.TryParse(System.Text.Encoding.UTF8.GetString(buscador.celda.Value), exp) Then
                            q.activa5 = exp / 1000
                        End If
                    ElseIf buscador.celda.Key.ColumnFamily = "activa6" Then
                        If Double.TryParse(System.Text.Encoding.UTF8.GetString(buscador.celda.Value), exp) Then
                            q.activa6 = exp / 1000
                        End If
                    ElseIf buscador.celda.Key.ColumnFamily = "reactiva1" Then
                        If Double.TryParse(System.Text.Encoding.UTF8.GetString(buscador.celda.Value), exp) Then
                            q.reactiva1 = exp / 1000
                        End If
                    ElseIf buscador.celda.Key.ColumnFamily = "reactiva2" Then
                        If Double.TryParse(System.Text.Encoding.UTF8.GetString(buscador.celda.Value), exp) Then
                            q.reactiva2 = exp / 1000
                        End If
                    ElseIf buscador.celda.Key.ColumnFamily = "reactiva3" Then
                        If Double.TryParse(System.Text.Encoding.UTF8.GetString(buscador.celda.Value), exp) Then
                            q.reactiva3 = exp / 1000
                        End If
                    ElseIf buscador.celda.Key.ColumnFamily = "reactiva4" Then
                        If Double.TryParse(System.Text.Encoding.UTF8.GetString(buscador.celda.Value), exp) Then
                            q.reactiva4 = exp / 1000
                        End If
                    ElseIf buscador.celda.Key.ColumnFamily = "reactiva5" Then
                        If Double.TryParse(System.Text.Encoding.UTF8.GetString(buscador.celda.Value), exp) Then
                            q.reactiva5 = exp / 1000
                        End If
                    ElseIf buscador.celda.Key.ColumnFamily = "reactiva6" Then
                        If Double.TryParse(System.Text.Encoding.UTF8.GetString(buscador.celda.Value), exp) Then
                            q.reactiva6 = exp / 1000
                        End If
                    ElseIf buscador.celda.Key.ColumnFamily = "potencia1" Then
                        If Double.TryParse(System.Text.Encoding.UTF8.GetString(buscador.celda.Value), exp) Then
                            q.potencia1 = exp / 1000
                        End If
                    ElseIf buscador.celda.Key.ColumnFamily = "potencia2" Then
                        If Double.TryParse(System.Text.Encoding.UTF8.GetString(buscador.celda.Value), exp) Then
                            q.potencia2 = exp / 1000
                        End If
                    ElseIf buscador.celda.Key.ColumnFamily = "potencia3" Then
                        If Double.TryParse(System.Text.Encoding.UTF8.GetString(buscador.celda.Value), exp) Then
                            q.potencia3 = exp / 1000
                        End If
                    ElseIf buscador.celda.Key.ColumnFamily = "potencia4" Then
                        If Double.TryParse(System.Text.Encoding.UTF8.GetString(buscador.celda.Value), exp) Then
                            q.potencia4 = exp / 1000
                        End If
                    ElseIf buscador.celda.Key.ColumnFamily = "potencia5" Then
                        If Double.TryParse(System.Text.Encoding.UTF8.GetString(buscador.celda.Value), exp) Then
                            q.potencia5 = exp / 1000
                        End If
                    ElseIf buscador.celda.Key.ColumnFamily = "potencia6" Then
                        If Double.TryParse(System.Text.Encoding.UTF8.GetString(buscador.celda.Value), exp) Then
                            q.potencia6 = exp / 1000
                        End If
                    End If
                End If

            Loop

            ' Returning from inside the three Using blocks disposes the scanner, the table and the
            ' namespace before the caller receives the list.
            Return l
            End Using
            End Using
            End Using
        Catch ex As Exception
            ' Any exception, including a failed connection or a missing table, produces a message
            ' box and an empty, non-null reading list.
            MessageBox.Show(ex.Message, "Welnerio")
            Dim t As New Consumos
            t.lecturas = New List(Of Lectura)
            Return t
        End Try
    End Function

    Private Sub btnCerrarDetalle1_Click(sender As Object, e As EventArgs) Handles btnCerrarDetalle1.Click
        ' Hides the first detail panel without disposing it, so its controls stay loaded for the
        ' next time it is shown.
        pnlDetalle1.Visible = False
    End Sub

    Private Sub btnCerrarDetalle1V1_Click(sender As Object, e As EventArgs) Handles btnCerrarDetalle1V1.Click
        ' Hides the second detail panel in the same way, leaving its controls and content in
        ' place.
        pnlDetalle1V1.Visible = False
    End Sub

End Class
