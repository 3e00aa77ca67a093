Imports System.Runtime.InteropServices ' libreria para exportar datos a Excel
Imports System.Data.SqlClient
Imports System.Data.OleDb ' libreria para leer datos de excel
Imports Hypertable
Imports System.ComponentModel
Imports C1.Win.C1Excel

Partial Public Class SIPS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on the UI thread after BuscarExcelBGV1 finishes, and shows the first page of toddoV1
    ''' with both page indexes reset to 0. A null Paginas list, or an empty first page, ends with a
    ''' message and loads no page; only the empty-page case also rebinds the grid and zeroes the
    ''' labels. When NoEncontrados holds comma-separated CUPS, the panel reports how many there are
    ''' (for example "A, B, C" splits into 3) and is moved to a fixed spot and brought to the front.
    ''' </summary>
    Private Sub BuscarExcelBGV1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BuscarExcelBGV1.RunWorkerCompleted
        Try
            paginaMostrada = 0
            paginaMostradaV1 = 0
            If toddoV1.Paginas IsNot Nothing Then
                If toddoV1.Paginas(0).Abonados.Count = 0 Then
                    lblTotalV1.Text = "0 coincidencias"
                    lblPaginaV1.Text = "Página 0 de 0"
                    gridDatosV1.SetDataBinding(toddoV1.Paginas(paginaMostrada).Abonados, "")
                    MessageBox.Show("No se han encontrado coincidencias", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Else
                MessageBox.Show("No se han encontrado coincidencias", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            cargarPaginaV1(toddoV1, paginaMostradaV1, False)
            lblPaginaV1.Text = "Página " & paginaMostradaV1 + 1 & " de " & toddoV1.Paginas.Count
            lblTotalV1.Text = conTotalV1 & " coincidencias"
            lblTotalV1.Visible = True
            If NoEncontrados <> "" Then
                txtNoEncontradosV1.Text = NoEncontrados
                lblNoEncontradosV1.Text = "No se han encontrado " & NoEncontrados.Split(",").Count & " CUPS."
                pnlNoEncontradosV1.Location = New System.Drawing.Point(265, 60)
                pnlNoEncontradosV1.BringToFront()
                pnlNoEncontradosV1.Visible = True
            End If
            ' The tab is re-enabled only on the path that loaded a page; the early exits leave it
            ' as it was.
            bloquearTabTraspasoV1(False)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Swallows every key except Enter (character code 13), so nothing can be typed into the tariff
    ''' combo.
    ''' </summary>
    Private Sub cmbTar_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cmbRevTarifa.KeyPress
        If Asc(e.KeyChar) <> 13 Then
            e.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' Empties the shared NoEncontrados string as well as the panel's text box, not just the
    ''' display.
    ''' </summary>
    Private Sub btnCerrarNoEncontrados_Click(sender As Object, e As EventArgs) Handles btnCerrarNoEncontrados.Click
        pnlNoEncontrados.Visible = False
        txtNoEncontrados.Text = ""
        NoEncontrados = ""
    End Sub


#Region "Revision"

    ''' <summary>
    ''' A click while the worker is busy is ignored, and any earlier result is unbound and ungrouped
    ''' first. Assigning a new BackgroundWorker to CargarRevisionBG rewires the Handles clauses
    ''' below to it, because they require a WithEvents field. WorkerReportsProgress must be set
    ''' before RunWorkerAsync because cargarRevision calls ReportProgress throughout. The DoWork
    ''' handler never reads the False argument. Reloj is switched off again in RunWorkerCompleted.
    ''' </summary>
    Private Sub btnActRevision_Click(sender As Object, e As EventArgs) Handles btnActRevision.Click
        If CargarRevisionBG IsNot Nothing AndAlso CargarRevisionBG.IsBusy Then Exit Sub
        If gridRevision.DataSource IsNot Nothing Then
            gridRevision.SetDataBinding(Nothing, "")
            gridRevision.GroupedColumns.Clear()
            lblContadorRev.Text = ""
        End If

        CargarRevisionBG = New BackgroundWorker
        pbRev.Value = 0
        pbRev.Visible = True

        CargarRevisionBG.WorkerReportsProgress = True
        CargarRevisionBG.RunWorkerAsync(False)
        Reloj.Enabled = True
    End Sub

    Private Sub cargarRevision()
        Try
            CargarRevisionBG.ReportProgress(0, "...Obteniendo información desde Energía...")
            cargarDuplicados()

            Dim consulta As String = ""
            Dim parametros As New List(Of SqlParameter)
            ' The text boxes belong to the UI thread, so Me.Invoke runs each lambda there and
            ' hands back the value.
            Dim revCups As String = CStr(Me.Invoke(New Func(Of String)(Function() txtRevCups.Text)))
            Dim revDis As String = CStr(Me.Invoke(New Func(Of String)(Function() txtRevDis.Text)))
            Dim revNombre As String = CStr(Me.Invoke(New Func(Of String)(Function() txtRevNombre.Text)))
            Dim revCiudad As String = CStr(Me.Invoke(New Func(Of String)(Function() txtRevCiudad.Text)))
            Dim revProvincia As String = CStr(Me.Invoke(New Func(Of String)(Function() txtRevProvincia.Text)))
            Dim revContrato As Boolean = CBool(Me.Invoke(New Func(Of Boolean)(Function() chkContrato.Checked)))
            ' Each non-empty filter appends an AND clause with its own parameter. LIKE filters
            ' wrap the value in % so it can match anywhere, while the distributor must match
            ' exactly. fechaAlta and tarifaRev are read directly rather than through Invoke.
            If fechaAlta <> "" Then
                consulta = consulta & " and fechaAltaComer > @fechaAlta "
                parametros.Add(New SqlParameter("@fechaAlta", fechaAlta))
            End If
            If revCups <> "" Then
                consulta = consulta & " and cups like @cups"
                parametros.Add(New SqlParameter("@cups", "%" & revCups & "%"))
            End If
            If revDis <> "" Then
                consulta = consulta & " and d.Nombre = @dis"
                parametros.Add(New SqlParameter("@dis", revDis))
            End If
            If revNombre <> "" Then
                consulta = consulta & " and a.nombreAbonado like @nombre"
                parametros.Add(New SqlParameter("@nombre", "%" & revNombre & "%"))
            End If
            If revCiudad <> "" Then
                consulta = consulta & " and ciu.[texto-ciudad] like @ciudad"
                parametros.Add(New SqlParameter("@ciudad", "%" & revCiudad & "%"))
            End If
            If revProvincia <> "" Then
                consulta = consulta & " and prov.[prov-nom] like @provincia"
                parametros.Add(New SqlParameter("@provincia", "%" & revProvincia & "%"))
            End If
            If revProvincia <> "" Then
                consulta = consulta & " and prov.[prov-nom] like @provincia2"
                parametros.Add(New SqlParameter("@provincia2", "%" & revProvincia & "%"))
            End If
            If tarifaRev <> "" Then
                consulta = consulta & " and t.texto like @tarifa"
                parametros.Add(New SqlParameter("@tarifa", "%" & tarifaRev & "%"))
            End If
            ' The contract filter is a fixed literal and needs no parameter.
            If revContrato = True Then
                consulta = consulta & " and a.aplimax = 'C' "
            End If

            Dim consultaEnergiaTODO As String
            ' Selects active subscribers (condabo not 'Baja'). CUPS is the first 20 characters,
            ' used as the Hypertable row key and the grid group, while cup keeps the full value.
            ' The NOT IN subquery drops any CUPS whose 20-character prefix appears on more than
            ' one active subscriber, so each remaining CUPS has a single Energía row. The later
            ' lookup by CUPS relies on that.
            consultaEnergiaTODO = "select left(a.cups,20) as CUPS, a.cups as cup, d.Nombre as dist, a.NombreAbonado as nombre, ciu.[texto-ciudad] as pob_sum, " & _
                                    "prov.[prov-nom] as pro_sum, t.texto as tar, a.pot1 as pc1, a.pot2 as pc2, a.pot3 as pc3, a.pot4 as pc4, a.pot5 as pc5, " & _
                                    "a.pot6 as pc6, 'Energía' as db from Abonados a " & _
                                    "left join ciudadessuministros ciu on a.ciudad = ciu.codigo left join Tablaprovincias prov on ciu.provincia = prov.[prov-cod] " & _
                                    "left join tarifaspeajes t on  a.tarifapeaje = t.codigo left join EmpresasDistribuidoras d on  a.EmpPeaje = d.Codigo " & _
                                    "where a.condabo <> 'Baja' " & consulta & " and LEFT(a.cups,20) not in (select distinct left(cups,20) as cupsRepetido from Abonados where CondaBo <> 'Baja' group by left(cups,20) having count(*) > 1 )"
            Dim Command As SqlClient.SqlCommand
            Command = New SqlCommand(consultaEnergiaTODO, dbSIGE)
            Command.Parameters.AddRange(parametros.ToArray)
            ' A timeout of 0 lets the query run with no time limit.
            Command.CommandTimeout = 0
            Dim dataAdapter As SqlClient.SqlDataAdapter
            dataAdapter = New SqlClient.SqlDataAdapter(Command)
            Dim tablaRev2 As New DataTable
            dataAdapter.Fill(tablaRev2)

            If tablaRev2.Rows.Count = 0 Then
                todoRev = New TodoRev
                CargarRevisionBG.ReportProgress(99, "")
                Exit Sub
            End If

            ' conTotal counts the distinct SIPS keys found and is compared below against the
            ' number of Energía rows.
            CargarRevisionBG.ReportProgress(1, "...Obteniendo información desde SIPS...")
            conectarHT()
            conTotal = 0
            Dim nombreNS As INamespace
            nombreNS = Client.OpenNamespace(nombreBD)
            table = nombreNS.OpenTable("Datos")
            ' This spec is replaced below whenever there are keys to scan.
            Dim spec As New ScanSpec With {.KeysOnly = True, .ScanAndFilter = True, .MaxRows = 10000}

            Dim conTodo As New List(Of String)
            Dim conAbo As New List(Of String)
            For Each rows As Data.DataRow In tablaRev2.Rows
                ' Only non-empty CUPS become scan keys.
                If rows(0).ToString <> "" Then conTodo.Add(rows(0))
            Next
            ' If every CUPS is empty, the result is one page with an empty list and no further
            ' progress text; the completion handler's Count = 0 branch reports no matches.
            If conTodo.Count = 0 Then
                todoRev = New TodoRev
                todoRev.Paginas = New List(Of PaginaRev)
                todoRev.Paginas.Add(New PaginaRev)
                todoRev.Paginas(0).nPagina = 1
                todoRev.Paginas(0).Abonados = New List(Of AbonadoRev)
                Exit Sub
            Else
                ' AddRow limits the scan to exactly these row keys, and KeysOnly returns cells
                ' without values, since only the key is used.
                spec = New ScanSpec().AddRow(conTodo)

                spec.KeysOnly = True
                Using scanner As ITableScanner = table.CreateScanner(spec)

                ' There is only one page: every SIPS and Energía record goes into Paginas(0).
                todoRev = New TodoRev
                todoRev.Paginas = New List(Of PaginaRev)
                todoRev.Paginas.Add(New PaginaRev)
                todoRev.Paginas(0).nPagina = 1
                todoRev.Paginas(0).Abonados = New List(Of AbonadoRev)

                Dim cell As New Cell
                Dim anteriorCUPS As String = ""
                ' The scanner returns one cell per column, so a row arrives as consecutive cells
                ' with the same key. anteriorCUPS skips the repeats so each row adds a single
                ' record. Keys not starting with "ES" are ignored.
                While scanner.Next(cell)
                    If Not cell.Key.Row.StartsWith("ES") Then
                    Else
                        If anteriorCUPS = cell.Key.Row Then Continue While


                        Dim Ficha As New AbonadoRev
                        Ficha.CUPS = cell.Key.Row
                        Ficha.Origen = "SIPS"
                        anteriorCUPS = Ficha.CUPS
                        conTotal += 1
                        conAbo.Add(anteriorCUPS)

                        todoRev.Paginas(0).Abonados.Add(Ficha)

                    End If
                End While
                End Using

            End If
            ' Unmatched rows are looked for only when fewer keys were found than there are Energía
            ' rows.
            CargarRevisionBG.ReportProgress(2, "...Procesando información...")
            NoEncontrados = ""
            If conTotal < tablaRev2.Rows.Count Then
                ' Each Energía CUPS with no SIPS key is appended to NoEncontrados as a
                ' comma-separated list.
                For Each rows In tablaRev2.Rows
                    Dim enc As Boolean = False
                    For Each abo In conAbo
                        ' Both sides are cut to 20 characters; a CUPS shorter than that, such as
                        ' an empty one, is taken as not found.
                        If rows(0).ToString.Length >= 20 AndAlso rows(0).ToString.Substring(0, 20) = abo.Substring(0, 20) Then
                            enc = True
                            Exit For
                        End If
                    Next
                    If enc = False Then
                        If NoEncontrados = "" Then
                            NoEncontrados = rows(0).ToString
                        Else
                            NoEncontrados = NoEncontrados & ", " & rows(0).ToString
                        End If
                    End If
                Next

                ' Blanks cup on unmatched rows to mark them for removal in the next loop.
                For x As Integer = 0 To tablaRev2.Rows.Count - 1
                    Dim encontrado As Boolean = False
                    For Each abo In conAbo
                        If tablaRev2.Rows(x).Item("cup").ToString.Length >= 20 AndAlso tablaRev2.Rows(x).Item("cup").ToString.Substring(0, 20) = abo.Substring(0, 20) Then
                            encontrado = True
                            Exit For
                        End If
                    Next
                    If encontrado = False Then tablaRev2.Rows(x).Item("cup") = ""
                Next

                ' Rows are removed while iterating, so after each RemoveAt, Ix steps back to
                ' recheck the row that slid into its place, and conRowTemp tracks the shrinking
                ' count. Example with 4 rows and row 1 blank: Ix 0 is kept; at Ix 1 the row is
                ' removed, conRowTemp becomes 3 and Ix returns to 0. Ix 1 and 2 then check the
                ' former rows 2 and 3, and at Ix 3, which equals conRowTemp, the loop exits.
                Dim conRow As Integer = tablaRev2.Rows.Count - 1
                Dim conRowTemp As Integer = conRow + 1
                For Ix As Integer = 0 To conRow
                    If Ix = conRowTemp Then Exit For
                    If tablaRev2.Rows(Ix).Item("cup").ToString = "" Then
                        tablaRev2.Rows.RemoveAt(Ix)
                        conRowTemp -= 1
                        Ix -= 1
                    End If
                Next
            Else
                NoEncontrados = ""
            End If

            ' Called while page 0 still holds only the SIPS records, before any Energía record is
            ' added.
            If todoRev.Paginas(0).Abonados.Count > 0 Then cargarPaginaRev(todoRev, 0, True)

            ' For each remaining Energía row, its SIPS partner is found by CUPS and a second
            ' record is built next to it. Text fields are compared after trimming and
            ' upper-casing, with null treated as empty, so "Madrid " and "MADRID" raise no flag.
            ' Flags are set only on the Energía record.
            For Each rowEnergia As Data.DataRow In tablaRev2.Rows
                Dim item = (From s In todoRev.Paginas(0).Abonados
                           Where s.CUPS = rowEnergia("CUPS")).First

                Dim FichaV1 As New AbonadoRev
                FichaV1.CUPS = rowEnergia("CUPS")

                FichaV1.nombreEmpresaDistribuidora = rowEnergia("dist").ToString
                If If(item.nombreEmpresaDistribuidora, String.Empty).Trim.ToUpper <> If(FichaV1.nombreEmpresaDistribuidora, String.Empty).Trim.ToUpper Then FichaV1.distintoDistri = True

                FichaV1.municipioPS = rowEnergia("pob_sum").ToString
                If If(item.municipioPS, String.Empty).Trim.ToUpper <> If(FichaV1.municipioPS, String.Empty).Trim.ToUpper Then FichaV1.distintoCiudad = True

                FichaV1.codigoProvinciaPS = rowEnergia("pro_sum").ToString
                If If(item.codigoProvinciaPS, String.Empty).Trim.ToUpper <> If(FichaV1.codigoProvinciaPS, String.Empty).Trim.ToUpper Then FichaV1.distintoProvincia = True

                FichaV1.codigoTarifaATREnVigor = rowEnergia("tar").ToString
                If If(item.codigoTarifaATREnVigor, String.Empty).Trim.ToUpper <> If(FichaV1.codigoTarifaATREnVigor, String.Empty).Trim.ToUpper Then FichaV1.distintoTarifa = True


                ' A null power value is left unset. Text is parsed with the current culture.
                If Not IsDBNull(rowEnergia("pc1")) Then FichaV1.potenciasContratadasEnWP1 = CDbl(rowEnergia("pc1").ToString)
                If Not IsDBNull(rowEnergia("pc2")) Then FichaV1.potenciasContratadasEnWP2 = CDbl(rowEnergia("pc2").ToString)
                If Not IsDBNull(rowEnergia("pc3")) Then FichaV1.potenciasContratadasEnWP3 = CDbl(rowEnergia("pc3").ToString)
                If Not IsDBNull(rowEnergia("pc4")) Then FichaV1.potenciasContratadasEnWP4 = CDbl(rowEnergia("pc4").ToString)
                If Not IsDBNull(rowEnergia("pc5")) Then FichaV1.potenciasContratadasEnWP5 = CDbl(rowEnergia("pc5").ToString)
                If Not IsDBNull(rowEnergia("pc6")) Then FichaV1.potenciasContratadasEnWP6 = CDbl(rowEnergia("pc6").ToString)

                ' FetchCellStyle colours only records with this origin; SIPS records are skipped.
                FichaV1.Origen = "Energía"
                todoRev.Paginas(0).Abonados.Add(FichaV1)
            Next

            ' The percentages 98 and 99 are not read by ProgressChanged; the empty text just
            ' clears the status label.
            CargarRevisionBG.ReportProgress(98, "")
        Catch ex As Exception
            todoRev = New TodoRev
            CargarRevisionBG.ReportProgress(99, "")
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Worker-thread entry point; all the work happens in cargarRevision.
    ''' </summary>
    Private Sub CargarRevision_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles CargarRevisionBG.DoWork
        Try
            cargarRevision()
        Catch ex As Exception
            CargarRevisionBG.ReportProgress(99, "")
            MessageBox.Show(ex.Message, "Welnerio")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Only the message text is shown; the percentage argument is ignored, and an empty string
    ''' clears the label.
    ''' </summary>
    Private Sub CargarRevisionBG_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles CargarRevisionBG.ProgressChanged
        lblProgresoRev.Text = e.UserState
    End Sub

    ''' <summary>
    ''' Back on the UI thread. A null at any level, or an empty list, shows no matches. Otherwise,
    ''' sorting by CUPS places each CUPS's SIPS and Energía records together. The sorted list
    ''' replaces page 0 so that the grid's row bookmarks index the same list that FetchCellStyle
    ''' reads.
    ''' </summary>
    Private Sub CargarRevision_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles CargarRevisionBG.RunWorkerCompleted
        Try
            If todoRev IsNot Nothing Then
                If todoRev.Paginas IsNot Nothing Then
                    If todoRev.Paginas(0).Abonados IsNot Nothing Then
                        If todoRev.Paginas(0).Abonados.Count > 0 Then
                            gridRevision.DataSource = Nothing

                            todoRev.Paginas(0).Abonados = (From s In todoRev.Paginas(0).Abonados
                                                                 Order By s.CUPS).ToList

                            gridRevision.SetDataBinding(todoRev.Paginas(0).Abonados, "")
                            gridRevision.GroupedColumns.Add(gridRevision.Columns("CUPS"))
                            ' Each CUPS adds two records, so Count / 2 is the number of groups.
                            ' The bound (groups - 1) * 3 reaches the last group when each expanded
                            ' group takes a header and two data rows. For example, 6 records give
                            ' 3 groups and x runs from 0 to 6. The operator / is floating-point
                            ' division, hence the Double counter.
                            For x As Double = 0 To (todoRev.Paginas(0).Abonados.Count / 2 - 1) * 3
                                gridRevision.ExpandGroupRow(x)
                            Next
                            lblContadorRev.Text = todoRev.Paginas(0).Abonados.Count / 2 & " coincidencias."
                        Else
                            gridRevision.SetDataBinding(Nothing, "")
                            lblContadorRev.Text = "No se han encontrado coincidencias."
                        End If
                    Else
                        gridRevision.SetDataBinding(Nothing, "")
                        lblContadorRev.Text = "No se han encontrado coincidencias."
                    End If
                Else
                    gridRevision.SetDataBinding(Nothing, "")
                    lblContadorRev.Text = "No se han encontrado coincidencias."
                End If
            Else
                gridRevision.SetDataBinding(Nothing, "")
                lblContadorRev.Text = "No se han encontrado coincidencias."
            End If

            ' The button counts the comma-separated entries in Duplicados; an empty string means
            ' none.
            If Duplicados = "" Then
                btnDuplicados.Text = "Sin CUPS duplicados"
            Else
                btnDuplicados.Text = Duplicados.Split(",").Count & " CUPS duplicados"
            End If

            pbRev.Value = 100
            Reloj.Enabled = False

            pbRev.Visible = False
        Catch ex As Exception
            pbRev.Visible = False
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    Private Sub gridRevision_FetchCellStyle(sender As Object, e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles gridRevision.FetchCellStyle
        Try
            If gridRevision.DataSource Is Nothing Then
                Exit Sub
            End If
            If gridRevision.Splits(0).Rows(e.Row).RowType = C1.Win.C1TrueDBGrid.RowTypeEnum.DataRow Then
                If todoRev.Paginas(0).Abonados(gridRevision.RowBookmark(e.Row)).Origen = "SIPS" Then
                    Exit Sub
                End If
                If e.Column.Name = "Nombre" Then
                    If todoRev.Paginas(0).Abonados(gridRevision.RowBookmark(e.Row)).distintoNombre = True Then e.CellStyle.BackColor = Color.Tomato
                End If
                If e.Column.Name = "codigoEmpresaDistribuidora" Then
                    If todoRev.Paginas(0).Abonados(gridRevision.RowBookmark(e.Row)).distintoDistri = True Then e.CellStyle.BackColor = Color.Tomato
                End If
                If e.Column.Name = "Ciudad" Then
                    If todoRev.Paginas(0).Abonados(gridRevision.RowBookmark(e.Row)).distintoCiudad = True Then e.CellStyle.BackColor = Color.Tomato
                End If
                If e.Column.Name = "Provincia" Then
                    If todoRev.Paginas(0).Abonados(gridRevision.RowBookmark(e.Row)).distintoProvincia = True Then e.CellStyle.BackColor = Color.Tomato
                End If
                If e.Column.Name = "Tarifa" Then
                    If todoRev.Paginas(0).Abonados(gridRevision.RowBookmark(e.Row)).distintoTarifa = True Then e.CellStyle.BackColor = Color.Tomato
                End If

            End If
        Catch ex As Exception
            pbRev.Visible = False
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub FiltrarCambios()
        Try

            Dim vista As New DataView(tablaRevTodo)
            vista.Sort = "CUPS asc, db asc"
            If rbConCambios.Checked = True Then
                vista.RowFilter = "distintoDis = True or distintoNombre = True or distintoPob = True or distintoPro = True or distintoTar = True or distintoCups = True"
            ElseIf rbSinCambios.Checked = True Then
                vista.RowFilter = "distintoDis = false and distintoNombre = false and distintoPob = false and distintoPro = false and distintoTar = false and distintoCups = false"
            End If
            tablaRev = vista.ToTable
            If tablaRev.Rows.Count > 0 Then
                gridRevision.DataSource = Nothing
                gridRevision.SetDataBinding(Nothing, "")
                gridRevision.SetDataBinding(tablaRev, "")

                gridRevision.GroupedColumns.Clear()
                gridRevision.GroupedColumns.Add(gridRevision.Columns("CUPSs"))
                gridRevision.ExpandGroupRow(-1)

                lblContadorRev.Text = tablaRev.Rows.Count / 2 & " coincidencias."
            Else
                gridRevision.GroupedColumns.Clear()
                gridRevision.SetDataBinding(tablaRev, "")
                lblContadorRev.Text = "No se han encontrado coincidencias."
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
#End Region


End Class
