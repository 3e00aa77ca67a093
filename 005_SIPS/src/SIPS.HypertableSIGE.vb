Imports System.Data.SqlClient
Imports System.Globalization
Imports Hypertable

Partial Public Class SIPS
    Inherits System.Windows.Forms.Form

#Region "SIPS (Hypertable)"
    ''' <summary>
    ''' Opens the client on the SIPS store named by [BaseDatosSIPS] Ubicacion of the INI (Datos.server) once per form.
    ''' </summary>
    Private Sub conectarHT()
        If Client Is Nothing Then
            Client = Context.Create("Provider=Hyper;Uri=" & Datos.server).CreateClient()
        End If
    End Sub

    ''' <summary>
    ''' Reads from the table every column of the listed supply points and copies each value into the
    ''' property of the same name (text as is, numbers written with a decimal point).
    ''' </summary>
    Private Sub rellenarFichas(Of T)(ByVal tabla As ITable, ByVal fichas As List(Of T))
        Dim porCups As New Dictionary(Of String, T)
        For Each ficha As T In fichas
            porCups(GetType(T).GetProperty("CUPS").GetValue(ficha, Nothing)) = ficha
        Next
        If porCups.Count = 0 Then Exit Sub
        Using scanner As ITableScanner = tabla.CreateScanner(New ScanSpec().AddRow(porCups.Keys))
        Dim celda As New Cell
        While scanner.Next(celda)
            If celda.Value Is Nothing OrElse Not porCups.ContainsKey(celda.Key.Row) Then Continue While
            Dim propiedad As Reflection.PropertyInfo = GetType(T).GetProperty(celda.Key.ColumnFamily)
            If propiedad Is Nothing OrElse Not propiedad.CanWrite Then Continue While
            Dim texto As String = System.Text.Encoding.UTF8.GetString(celda.Value)
            Dim numero As Double
            If propiedad.PropertyType Is GetType(String) Then
                propiedad.SetValue(porCups(celda.Key.Row), texto, Nothing)
            ElseIf Double.TryParse(texto, NumberStyles.Float, CultureInfo.InvariantCulture, numero) Then
                propiedad.SetValue(porCups(celda.Key.Row), numero, Nothing)
            End If
        End While
        End Using
    End Sub

    ''' <summary>
    ''' Fills the supply points of page indice from the "Datos" table and shows the page in gridDatos, unless
    ''' every page is being loaded (cargandoTodo) or sinMostrar asks to leave the grid alone.
    ''' </summary>
    Private Sub cargarPagina(ByVal t As Todo, ByVal indice As Integer, ByVal sinMostrar As Boolean)
        Try
            conectarHT()
            rellenarFichas(Client.OpenNamespace(Datos.nombreBD).OpenTable("Datos"), t.Paginas(indice).Abonados)
            If Not cargandoTodo And Not sinMostrar Then gridDatos.SetDataBinding(t.Paginas(indice).Abonados, "", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' As cargarPagina, adding the holder's data of the "LOPD" table, for gridDatosV1.
    ''' </summary>
    Private Sub cargarPaginaV1(ByVal t As Todo, ByVal indice As Integer, ByVal sinMostrar As Boolean)
        Try
            conectarHT()
            Dim ns As INamespace = Client.OpenNamespace(Datos.nombreBD)
            rellenarFichas(ns.OpenTable("Datos"), t.Paginas(indice).Abonados)
            rellenarFichas(ns.OpenTable("LOPD"), t.Paginas(indice).Abonados)
            If Not cargandoTodo And Not sinMostrar Then gridDatosV1.SetDataBinding(t.Paginas(indice).Abonados, "", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the SIPS side of the review from the "Datos" table; called from the review worker with sinMostrar True.
    ''' </summary>
    Private Sub cargarPaginaRev(ByVal t As TodoRev, ByVal indice As Integer, ByVal sinMostrar As Boolean)
        conectarHT()
        rellenarFichas(Client.OpenNamespace(Datos.nombreBD).OpenTable("Datos"), t.Paginas(indice).Abonados)
        If Not sinMostrar Then gridRevision.SetDataBinding(t.Paginas(indice).Abonados, "")
    End Sub

    ''' <summary>
    ''' The LOPD tab's points live in toddoV1 and are counted in traspasadosV1; TraspasarCup works on toddo and
    ''' traspasados, so both are lent to it for the call and given back afterwards.
    ''' </summary>
    Private Sub TraspasarCupV1(ByVal cups As String)
        Dim todoBusqueda As Todo = toddo
        Dim traspasadosBusqueda As Integer = traspasados
        toddo = toddoV1
        Try
            TraspasarCup(cups)
            traspasadosV1 += traspasados - traspasadosBusqueda
        Finally
            toddo = todoBusqueda
            traspasados = traspasadosBusqueda
        End Try
    End Sub

    ''' <summary>
    ''' Province listing (btnListadoProv): runs the LOPD search once per province with the filters on screen and
    ''' exports each province that has points.
    ''' </summary>
    Private Sub cargarListaProvincias()
        CargarGridBGV1 = New System.ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}
        For Each fila As DataRow In dtcodigoEmpresaProvincias.Rows
            provincia = fila("Provincia").ToString
            txtFiltroProvinciaV1.Text = fila("Codigo").ToString
            ListaProvinciasBG.ReportProgress(0, "Provincia " & provincia)
            cargarDatosV1()
            If conTotalV1 > 0 Then ExportarInfoExcelListadoProvincias()
            If ListaProvinciasBG.CancellationPending Then Exit Sub
        Next
    End Sub

    ''' <summary>
    ''' Municipality listing (btnListadoMun): runs the LOPD search once per postcode from CP_desde to CP_hasta and
    ''' exports each postcode that has points.
    ''' </summary>
    Private Sub cargarListaMunicipios()
        CargarGridBGV1 = New System.ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}
        Do While CP_desde <= CP_hasta
            txtFiltroCPV1.Text = CP_desde.ToString("00000")
            ListaMunicipiosBG.ReportProgress(0, "Código postal " & CP_desde.ToString("00000"))
            cargarDatosV1()
            If conTotalV1 > 0 Then ExportarInfoExcelListadoMunicipios()
            If ListaMunicipiosBG.CancellationPending Then Exit Sub
            CP_desde += 1
        Loop
    End Sub

    ''' <summary>
    ''' Adds to the Búsqueda and Búsqueda LOPD distributor combos, after their placeholder, the distributor names
    ''' the SIPS store holds (nombreEmpresaDistribuidora, the text cargarDatos and cargarDatosV1 compare with).
    ''' </summary>
    Private Sub cargarComboDistribuidora()
        Try
            conectarHT()
            Dim scanSpec As New ScanSpec()
            scanSpec.AddColumn("nombreEmpresaDistribuidora")
            Using s As ITableScanner = Client.OpenNamespace(Datos.nombreBD).OpenTable("Datos").CreateScanner(scanSpec)
            Dim nombres As New SortedSet(Of String)
            Dim cell As New Cell()
            While s.Next(cell)
                If cell.Value IsNot Nothing AndAlso cell.Value.Length > 0 Then nombres.Add(System.Text.Encoding.UTF8.GetString(cell.Value))
            End While
            For Each nombre As String In nombres
                cmbFiltroDistribuidora.Items.Add(nombre)
                cmbFiltroDistribuidoraV1.Items.Add(nombre)
            Next
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
#End Region

#Region "Consumos a SIGE"
    ''' <summary>
    ''' Copies the SIPS readings of a point into SIGE AbonadosPotenciales' consumptions (PotencialesConsumos).
    ''' </summary>
    Private Sub TraspasarConsumos(ByVal cup As String, ByVal codAbonado As String, ByVal tarifaATR As String, ByVal esCNMC As Boolean)
        grabarConsumos("PotencialesConsumos", cup, CInt(codAbonado), tarifaATR, esCNMC)
    End Sub

    ''' <summary>
    ''' Copies the SIPS readings of a point into AbonadosConsumos of an abonado in ALTA, leaves the outcome in
    ''' traspasadoEste and in the RESULTADO column of log row iLogTraspaso.
    ''' </summary>
    Private Sub TraspasarConsumosAltas(ByVal cups As String, ByVal codAbonado As Integer, ByVal tarifa As String, ByVal esCNMC As Boolean)
        Dim resultado As String
        Try
            Dim grabados As Integer = grabarConsumos("AbonadosConsumos", cups, codAbonado, tarifa, esCNMC)
            traspasadoEste = grabados > 0
            resultado = If(grabados > 0, "Traspasados " & grabados & " consumos", "Sin consumos nuevos en el SIPS")
        Catch ex As Exception
            traspasadoEste = False
            resultado = "Error: " & ex.Message
        End Try
        If dtLog IsNot Nothing AndAlso iLogTraspaso < dtLog.Rows.Count Then dtLog.Rows(iLogTraspaso)("RESULTADO") = resultado
    End Sub

    ''' <summary>
    ''' Inserts into tablaSIGE (same layout for AbonadosConsumos and PotencialesConsumos) the readings of the point
    ''' whose end date the client does not have yet. The periods follow TraspasarCup's powers: 2.0/2.1 in P2
    ''' (P1 when the distributor is not esCNMC), 2.0DH/2.1DH in P1 and P3; other tariffs period by period.
    ''' Returns how many readings were written.
    ''' </summary>
    Private Function grabarConsumos(ByVal tablaSIGE As String, ByVal cup As String, ByVal cliente As Integer, ByVal tarifa As String, ByVal cnmc As Boolean) As Integer
        Dim cmdExisten As New SqlCommand("SELECT FechaFinal FROM " & tablaSIGE & " WHERE Empresa = @empresa AND Cliente = @cliente", dbSIGE)
        cmdExisten.Parameters.AddWithValue("@empresa", CodigoEmpresa)
        cmdExisten.Parameters.AddWithValue("@cliente", cliente)
        Dim dtExisten As New DataTable
        Dim daExisten As New SqlDataAdapter(cmdExisten)
        daExisten.Fill(dtExisten)
        Dim finales As New HashSet(Of Date)
        For Each fila As DataRow In dtExisten.Rows
            If Not IsDBNull(fila(0)) Then finales.Add(CDate(fila(0)).Date)
        Next

        Dim grabados As Integer = 0
        tarifa = tarifa.Replace(" ", "").Trim
        For Each l As Lectura In ordenaConsumos(getConsumos(cup).lecturas).lecturas
            Dim fin, inicio As Date
            If Not Date.TryParse(l.fechaFin, fin) OrElse finales.Contains(fin.Date) Then Continue For
            Dim p() As Object = New Object() {l.activa1, l.activa2, l.activa3, l.activa4, l.activa5, l.activa6}
            If tarifa = "20" Or tarifa = "21" Then
                p = New Object() {Nothing, If(cnmc, l.activa2, l.activa1), Nothing, Nothing, Nothing, Nothing}
            ElseIf tarifa = "20DH" Or tarifa = "21DH" Then
                p = New Object() {l.activa1, Nothing, If(cnmc, l.activa3, l.activa2), Nothing, Nothing, Nothing}
            End If
            Dim cmd As New SqlCommand("INSERT INTO " & tablaSIGE & " (Empresa, Cliente, FechaInicial, FechaFinal, [Año], Periodo, ConsumoP1, ConsumoP2, ConsumoP3, ConsumoP4, ConsumoP5, ConsumoP6) VALUES (@empresa, @cliente, @inicio, @fin, @anyo, @periodo, @p1, @p2, @p3, @p4, @p5, @p6)", dbSIGE)
            cmd.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            cmd.Parameters.AddWithValue("@cliente", cliente)
            cmd.Parameters.AddWithValue("@inicio", If(Date.TryParse(l.fechaInicio, inicio), CObj(inicio), DBNull.Value))
            cmd.Parameters.AddWithValue("@fin", fin)
            cmd.Parameters.AddWithValue("@anyo", fin.Year)
            cmd.Parameters.AddWithValue("@periodo", fin.Month)
            For k As Integer = 0 To 5
                cmd.Parameters.AddWithValue("@p" & (k + 1), If(p(k), DBNull.Value))
            Next
            cmd.ExecuteNonQuery()
            finales.Add(fin.Date)
            grabados += 1
        Next
        Return grabados
    End Function

    ''' <summary>
    ''' SIGE town code of a town name of this company ("" when unknown or SIGE is not reachable).
    ''' </summary>
    Private Function getCodigoCiudad(ByVal ciudad As String) As String
        Try
            Dim cmd As New SqlCommand("SELECT codigo FROM Ciudades WHERE empresa = @empresa AND [texto-ciudad] = @ciudad", dbSIGE)
            cmd.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            cmd.Parameters.AddWithValue("@ciudad", ciudad)
            Return If(cmd.ExecuteScalar, "").ToString
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Text of a code of a CNMC code table (tabla "044": reading type). SIPS ships none of those tables, so the
    ''' code itself is what is shown.
    ''' </summary>
    Private Function getValor(ByVal tabla As String, ByVal codigo As String) As String
        Return codigo
    End Function

    ''' <summary>
    ''' Fills Duplicados with the CUPS that more than one abonado not in Baja shares, joined with ", ".
    ''' </summary>
    Private Sub cargarDuplicados()
        Duplicados = ""
        Dim da As New SqlDataAdapter("select distinct left(cups,20) as cupsRepetido from Abonados where CondaBo <> 'Baja' group by left(cups,20) having count(*) > 1", dbSIGE)
        Dim dtDuplicados As New DataTable
        da.Fill(dtDuplicados)
        For Each fila As DataRow In dtDuplicados.Rows
            Duplicados &= If(Duplicados = "", "", ", ") & fila(0).ToString
        Next
    End Sub

    ''' <summary>
    ''' Fills the review's distributor combo with SIGE's distributor names, which cargarRevision compares with.
    ''' </summary>
    Private Sub cargarComboDistribuidoraRev()
        cmbRevDis.Items.Add("")
        Try
            Dim cmd As New SqlCommand("SELECT DISTINCT Nombre FROM EmpresasDistribuidoras WHERE empresa = @empresa ORDER BY Nombre", dbSIGE)
            cmd.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            Dim dtDis As New DataTable
            Dim da As New SqlDataAdapter(cmd)
            da.Fill(dtDis)
            For Each fila As DataRow In dtDis.Rows
                cmbRevDis.Items.Add(fila(0).ToString)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
#End Region

End Class

''' <summary>
''' Reading finder of getConsumos: terminaEnFechaCelda tells whether a reading ends on the date of the current cell's qualifier.
''' </summary>
Public Class BuscadorLectura
    Public celda As Hypertable.Cell

    Public Function terminaEnFechaCelda(ByVal l As SIPS.Lectura) As Boolean
        Return l.fechaFin = Datos.strToDate(celda.Key.ColumnQualifier)
    End Function
End Class
