Imports System.IO
Imports System.Reflection
Imports SIPS
Imports FormSIPS = SIPS.SIPS

' Datos (the INI settings) is shared by every SIPS form, so the SIPS tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The SIPS form's own search, page, detail, export and transfer routines, run on a Hypertable stand-in store
''' written here for each test and removed after it (two 46001 VALENCIA points of distributors A and B, one 28001
''' MADRID point of A, 150 points in 46002 of B).
''' </summary>
Public Class BusquedaTests
    Implements IDisposable

    ''' <summary>
    ''' Cups1 is the only point with holder (LOPD) rows and readings.
    ''' </summary>
    Private Const Cups1 As String = "ES0021000000000001AB"
    ''' <summary>
    ''' Cups3 is the only point in 28001 MADRID.
    ''' </summary>
    Private Const Cups3 As String = "ES0021000000000003EF"
    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test gets its own store, and Dispose
    ''' deletes it.
    ''' </summary>
    Private ReadOnly almacen As String = CrearAlmacen()
    ''' <summary>
    ''' Field initializers run before the constructor body, so this captures the culture before New
    ''' replaces it.
    ''' </summary>
    Private ReadOnly cultura As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

    ''' <summary>SIPS reads and writes dates the Spanish way (strToDate builds "dd-MM-yyyy").</summary>
    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-ES")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Threading.Thread.CurrentThread.CurrentCulture = cultura
        Directory.Delete(almacen, True)
    End Sub

    ''' <summary>
    ''' Lays out raiz\SIPS with tab-separated lines of CUPS, key and value: Datos.tsv for point
    ''' fields, LOPD.tsv for the holder, and Consumos.tsv, where the key also carries the period end
    ''' date after a colon.
    ''' </summary>
    Private Shared Function CrearAlmacen() As String
        Dim raiz As String = Path.Combine(Path.GetTempPath(), "sips-busqueda-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(raiz, "SIPS"))
        Dim datos As New Text.StringBuilder
        ' Each point writes eight rows. The composite keys join their parts with no separator, so
        ' a point of DISTRIBUIDORA A in 46001 gets distriCP "DISTRIBUIDORA A46001" and cpCiudad
        ' "46001VALENCIA".
        Dim punto = Sub(cups As String, cp As String, ciudad As String, provincia As String, distribuidora As String)
                        For Each c In {"nombreEmpresaDistribuidora" & vbTab & distribuidora, "distriCP" & vbTab & distribuidora & cp,
                                       "codigoPostalPS" & vbTab & cp, "municipioPS" & vbTab & ciudad, "codigoProvinciaPS" & vbTab & provincia,
                                       "cpCiudad" & vbTab & cp & ciudad, "codigoTarifaATREnVigor" & vbTab & "2.0TD", "potenciasContratadasEnWP1" & vbTab & "3450"}
                            datos.Append(cups & vbTab & c & vbLf)
                        Next
                    End Sub
        punto(Cups1, "46001", "VALENCIA", "Valencia", "DISTRIBUIDORA A")
        punto("ES0021000000000002CD", "46001", "VALENCIA", "Valencia", "DISTRIBUIDORA B")
        punto(Cups3, "28001", "MADRID", "Madrid", "DISTRIBUIDORA A")
        ' The number is padded to twelve digits, so n = 7 gives ES0031000000000007XY, and the 150
        ' CUPS are all distinct.
        For n As Integer = 1 To 150
            punto("ES0031" & n.ToString("000000000000") & "XY", "46002", "VALENCIA", "Valencia", "DISTRIBUIDORA B")
        Next
        File.WriteAllText(Path.Combine(raiz, "SIPS", "Datos.tsv"), datos.ToString)
        File.WriteAllText(Path.Combine(raiz, "SIPS", "LOPD.tsv"), Cups1 & vbTab & "nombreTitular" & vbTab & "GARCIA PEREZ JUAN" & vbLf & Cups1 & vbTab & "nifTitular" & vbTab & "12345678Z" & vbLf)
        ' The reading period ends ten days and starts forty days before today, so it moves with
        ' the run date.
        Dim fin As String = Date.Today.AddDays(-10).ToString("yyyyMMdd")
        File.WriteAllText(Path.Combine(raiz, "SIPS", "Consumos.tsv"), Cups1 & vbTab & "fechaInicio:" & fin & vbTab & Date.Today.AddDays(-40).ToString("yyyyMMdd") & vbLf &
                          Cups1 & vbTab & "activa1:" & fin & vbTab & "123000" & vbLf)
        Return raiz
    End Function

    ''' <summary>A SIPS form whose INI settings point at the store (or at another folder).</summary>
    Private Function Formulario(Optional carpeta As String = Nothing) As FormSIPS
        ' Datos is shared module state, so the server folder and database name are set before the
        ' form is built.
        Datos.server = If(carpeta, almacen)
        Datos.nombreBD = "SIPS"
        Return New FormSIPS()
    End Function

    Private Shared Function Llamar(f As FormSIPS, rutina As String, ParamArray argumentos() As Object) As Object
        ' Reaches public and non-public instance routines. An exception inside the routine reaches
        ' the test wrapped in a TargetInvocationException.
        Return GetType(FormSIPS).GetMethod(rutina, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(f, argumentos)
    End Function

    Private Shared Function Campo(f As FormSIPS, nombre As String) As Object
        Return GetType(FormSIPS).GetField(nombre, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)
    End Function

    ''' <summary>Runs a routine while a timer notes and closes each message box it shows.</summary>
    Private Shared Function Mensajes(accion As Action) As List(Of String)
        Dim textos As New List(Of String)
        ' A WinForms timer ticks only while messages are pumped, which a modal message box does
        ' during accion. Each tick then records and closes every box that is open. Using stops and
        ' disposes the timer once accion returns.
        Using cierre As New Timer With {.Interval = 100}
            AddHandler cierre.Tick, Sub()
                                        ' ToList takes a copy first, because closing a box changes
                                        ' Application.OpenForms during the loop.
                                        For Each m As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                            textos.Add(CStr(m.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(m)))
                                            m.Close()
                                        Next
                                    End Sub
            cierre.Start()
            accion()
        End Using
        Return textos
    End Function

    <Fact>
    Public Sub BuscaPorCodigoPostalYCiudadYMuestraLaPaginaConSusDatos()
        Using f = Formulario()
            f.txtFiltroCP.Text = "46001"
            f.txtFiltroCiudad.Text = "Valencia"
            ' Two points are in 46001 VALENCIA. The mixed-case "Valencia" still finds the
            ' upper-case stored city.
            Assert.Empty(Mensajes(Sub() Llamar(f, "cargarDatos")))
            Assert.Equal(2, Campo(f, "conTotal"))
            Llamar(f, "cargarPagina", f.toddo, 0, False)
            Dim abonados = f.toddo.Paginas(0).Abonados
            Assert.Equal({Cups1, "ES0021000000000002CD"}, abonados.Select(Function(a) a.CUPS).ToArray())
            Assert.Equal("VALENCIA", abonados(0).municipioPS)
            ' The stored text "3450" comes back as a Double.
            Assert.Equal(3450.0, abonados(0).potenciasContratadasEnWP1)
            Assert.Same(abonados, f.gridDatos.DataSource)
            ' The distributor is picked in its combo, filled from the store once the form has started.
            Llamar(f, "cargarComboDistribuidora")
            GetType(FormSIPS).GetField("arrancando", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(f, False)
            ' Each distributor appears once, after the placeholder at index 0, so index 1 below
            ' selects DISTRIBUIDORA A.
            Assert.Equal({"Distribuidora...", "DISTRIBUIDORA A", "DISTRIBUIDORA B"}, f.cmbFiltroDistribuidora.Items.Cast(Of String)().ToArray())
            Assert.Equal(f.cmbFiltroDistribuidora.Items.Cast(Of String)(), f.cmbFiltroDistribuidoraV1.Items.Cast(Of String)())
            f.cmbFiltroDistribuidora.SelectedIndex = 1
            Llamar(f, "cargarDatos")
            ' The CP and city filters are still set, and adding distributor A leaves only Cups1 of
            ' the two VALENCIA points.
            Assert.Equal({Cups1}, f.toddo.Paginas(0).Abonados.Select(Function(a) a.CUPS).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub BuscaPorCupsEnteroOParcial()
        Using f = Formulario()
            f.txtFiltroCUPS.Text = Cups3
            Llamar(f, "cargarDatos")
            Assert.Equal({Cups3}, f.toddo.Paginas(0).Abonados.Select(Function(a) a.CUPS).ToArray())
            ' A lower-case tail of the CUPS still matches, so partial CUPS search ignores case.
            f.txtFiltroCUPS.Text = "03ef"
            Llamar(f, "cargarDatos")
            Assert.Equal({Cups3}, f.toddo.Paginas(0).Abonados.Select(Function(a) a.CUPS).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ConDistribuidoraYTarifaLaCiudadYLaProvinciaSeCumplenAmbas()
        ' Only the two A points get a distriTarifa row, keyed by the distributor name joined to
        ' the tariff.
        File.AppendAllText(Path.Combine(almacen, "SIPS", "Datos.tsv"), Cups1 & vbTab & "distriTarifa" & vbTab & "DISTRIBUIDORA A2.0TD" & vbLf &
                           Cups3 & vbTab & "distriTarifa" & vbTab & "DISTRIBUIDORA A2.0TD" & vbLf)
        Using f = Formulario()
            Dim buscar = Function(ciudad As String, provincia As String)
                             f.txtDis.Text = "DISTRIBUIDORA A"
                             f.txtTar.Text = "2.0TD"
                             f.txtFiltroCiudad.Text = ciudad
                             f.txtFiltroProvincia.Text = provincia
                             Llamar(f, "cargarDatos")
                             Return f.toddo.Paginas(0).Abonados.Select(Function(a) a.CUPS).ToArray()
                         End Function
            ' Distributor with tariff is combined with the city and the province, and a lower-case
            ' city matches.
            Assert.Equal({Cups1}, buscar("valencia", "Valencia"))
            ' A city and a province that belong to different points give nothing, so both filters
            ' must hold.
            Assert.Empty(buscar("VALENCIA", "Madrid"))
            ' An empty city is not used as a filter, and the province alone picks the MADRID
            ' point.
            Assert.Equal({Cups3}, buscar("", "Madrid"))
        End Using
    End Sub

    <Fact>
    Public Sub PaginaDeCienEnCienYAvanzaHastaLaUltima()
        Using f = Formulario()
            f.txtFiltroCP.Text = "46002"
            Llamar(f, "cargarDatos")
            ' 150 points in 46002 split into pages of 100 and 50.
            Assert.Equal({100, 50}, f.toddo.Paginas.Select(Function(p) p.Abonados.Count).ToArray())
            f.paginaMostrada = 0
            Llamar(f, "btnSiguiente_Click", Nothing, EventArgs.Empty)
            ' The first click moves from index 0 to 1. The second click is on the last page and
            ' stays there, while the label counts pages from 1.
            Llamar(f, "btnSiguiente_Click", Nothing, EventArgs.Empty)
            Assert.Equal(1, f.paginaMostrada)
            Assert.Equal("Página 2 de 2", f.lblPagina.Text)
            Assert.Same(f.toddo.Paginas(1).Abonados, f.gridDatos.DataSource)
            ' Index 49 is the last of the 50 rows on the second page.
            Assert.Equal("46002", f.toddo.Paginas(1).Abonados(49).codigoPostalPS)
        End Using
    End Sub

    <Fact>
    Public Sub LosTextosGuiaDeLosFiltrosVaciosNoFiltranYVuelvenAlSalir()
        Using f = Formulario()
            Llamar(f, "cargarDatos")
            ' With every filter left empty, the search returns no points rather than the whole
            ' store.
            Assert.Empty(f.toddo.Paginas(0).Abonados)
            Llamar(f, "txtFiltro_GotFocus", f.txtFiltroCP, EventArgs.Empty)
            Assert.Equal("", f.txtFiltroCP.Text)
            ' Leaving an empty box puts its placeholder back in gray.
            Llamar(f, "txtFiltro_LostFocus", f.txtFiltroCP, EventArgs.Empty)
            Assert.Equal("CP...", f.txtFiltroCP.Text)
            Assert.Equal(Color.Gray, f.txtFiltroCP.ForeColor)
        End Using
    End Sub

    <Fact>
    Public Sub LaConfiguracionLimitaLosResultados()
        Using f = Formulario()
            f.txtNResultados.Text = "7"
            ' Saving sets the result limit to 7, so the 150 points of 46002 are cut to 7.
            Llamar(f, "btnGuardarConfigurar_Click", Nothing, EventArgs.Empty)
            f.txtFiltroCP.Text = "46002"
            Llamar(f, "cargarDatos")
            Assert.Equal(7, Campo(f, "conTotal"))
        End Using
    End Sub

    <Fact>
    Public Sub ElDobleClicMuestraElDetalleYLosConsumos()
        Using f = Formulario()
            f.txtFiltroCUPS.Text = Cups1
            Llamar(f, "cargarDatos")
            Llamar(f, "cargarPagina", f.toddo, 0, False)
            ' Bookmark 0 selects the first row, which the double-click handler opens.
            f.gridDatos.Bookmark = 0
            Assert.Empty(Mensajes(Sub() Llamar(f, "gridDatos_DoubleClick", Nothing, Nothing)))
            Assert.Equal(Cups1, f.txtCUPSDet.Text)
            Assert.Equal("VALENCIA", f.txtPoblacionSum.Text)
            Dim lecturas = CType(f.gridConsumos1.DataSource, List(Of FormSIPS.Lectura))
            ' The stored activa1 of 123000 is shown as 123.0, so the value is divided by 1000.
            Assert.Equal(123.0, lecturas.Single().activa1)
        End Using
    End Sub

    <Fact>
    Public Sub LaBusquedaLopdPorNombreTraeLosDatosDelTitular()
        Using f = Formulario()
            ' The lower-case name matches the holder name, which is stored in upper case in
            ' LOPD.tsv.
            f.txtFiltroNombreV1.Text = "garcia"
            Llamar(f, "cargarDatosV1")
            Llamar(f, "cargarPaginaV1", f.toddoV1, 0, False)
            f.gridDatosV1.Bookmark = 0
            Llamar(f, "gridDatosV1_DoubleClick", Nothing, Nothing)
            Assert.Equal(Cups1, f.txtCUPSDetV1.Text)
            Assert.Equal("GARCIA PEREZ JUAN", f.txtNombre.Text)
            Assert.Equal("12345678Z", f.txtDNI.Text)
            ' An LOPD result also carries the point's Datos.tsv fields, such as its postal code.
            Assert.Equal("46001", f.toddoV1.Paginas(0).Abonados(0).codigoPostalPS)
        End Using
    End Sub

    <Fact>
    Public Sub ElTraspasoLopdTomaElPuntoDeLaBusquedaLopd()
        Using f = Formulario()
            f.txtFiltroCUPS.Text = Cups3
            Llamar(f, "cargarDatos")
            f.txtFiltroNombreV1.Text = "garcia"
            Llamar(f, "cargarDatosV1")
            ' Keeps the general search's result, so the test can show that the LOPD transfer
            ' leaves it in place.
            Dim busqueda = f.toddo
            ' The point is found among the LOPD results; its first read of SIGE (a Fill on dbSIGE, never opened here,
            ' as there is no SQL Server) then fails, and that error is the one message shown.
            Dim textos = Mensajes(Sub() Llamar(f, "TraspasarCupV1", Cups1))
            ' Produces the same exception a Fill with no connection throws, so the assertion does
            ' not depend on the message's wording.
            Dim sinConexion = Assert.Throws(Of InvalidOperationException)(Sub() Call New SqlClient.SqlDataAdapter(New SqlClient.SqlCommand("SELECT 1")).Fill(New DataTable))
            Assert.Equal(sinConexion.Message, Assert.Single(textos))
            Assert.Same(busqueda, f.toddo)
        End Using
    End Sub

    <Fact>
    Public Sub ExportaLaInformacionGeneralAExcel()
        Using f = Formulario()
            f.txtFiltroCP.Text = "46001"
            f.txtFiltroCiudad.Text = "VALENCIA"
            Llamar(f, "cargarDatos")
            Dim carpeta As String = Datos.AppPath(True) & "ExportacionesSIPS"
            ' Files already in the folder are noted, so the new export is the only new .xlsx;
            ' Single fails if there is none or more than one.
            Dim antes As String() = If(Directory.Exists(carpeta), Directory.GetFiles(carpeta), New String() {})
            ' The export ends by opening the file, which this machine cannot do, and says so in a message box.
            Mensajes(Sub() Llamar(f, "ExportarInfoExcel"))
            Dim fichero As String = Directory.GetFiles(carpeta, "*.xlsx").Except(antes).Single()
            Using libro As New ClosedXML.Excel.XLWorkbook(fichero)
                Dim usadas = libro.Worksheet(1).CellsUsed().Select(Function(c) c.GetString()).ToList()
                Assert.Contains(Cups1, usadas)
                ' The reading exported for Cups1 is the scaled value, 123.
                Assert.Contains("123", usadas)
            End Using
            File.Delete(fichero)
        End Using
    End Sub

    <Fact>
    Public Sub LaRevisionSeExportaEnHtmlYPdfMarcandoLasDiferencias()
        Using f = Formulario()
            Dim sips As New AbonadoRev With {.CUPS = Cups1, .Origen = "SIPS"}
            ' The page is bound with only the SIPS row. The Energía row, added after binding, has
            ' a different tariff and is flagged with distintoTarifa.
            f.todoRev = New TodoRev With {.Paginas = New List(Of PaginaRev) From {New PaginaRev With {.nPagina = 1, .Abonados = New List(Of AbonadoRev) From {sips}}}}
            Llamar(f, "cargarPaginaRev", f.todoRev, 0, True)
            f.todoRev.Paginas(0).Abonados.Add(New AbonadoRev With {.CUPS = Cups1, .Origen = "Energía", .municipioPS = "VALENCIA", .codigoTarifaATREnVigor = "3.0TD", .distintoTarifa = True})
            Dim html As String = Path.Combine(almacen, "revision.html"), pdf As String = Path.Combine(almacen, "revision.pdf")
            Llamar(f, "exportarRevision", html)
            Llamar(f, "exportarRevision", pdf)
            Assert.Contains("<td>2.0TD</td>", File.ReadAllText(html))
            ' Only the flagged tariff cell gets the tomato background.
            Assert.Contains("<td style=""background:tomato"">3.0TD</td>", File.ReadAllText(html))
            ' The PDF is read as Latin-1, so the accented origin name compares as text. Each row
            ' shows the CUPS, three spaces and the origin.
            Dim texto As String = File.ReadAllText(pdf, Text.Encoding.GetEncoding("iso-8859-1"))
            Assert.StartsWith("%PDF-1.4", texto)
            Assert.Contains(Cups1 & "   SIPS ", texto)
            Assert.Contains(Cups1 & "   Energía ", texto)
        End Using
    End Sub

    <Fact>
    Public Sub SinSipsAlcanzableLaBusquedaLoDice()
        ' Points the form at a folder that does not exist. The one message shown must name that
        ' folder.
        Using f = Formulario(Path.Combine(almacen, "no-existe"))
            f.txtFiltroCP.Text = "46001"
            Dim textos = Mensajes(Sub() Llamar(f, "cargarDatos"))
            Assert.Contains("no-existe", Assert.Single(textos))
        End Using
    End Sub

    <Fact>
    Public Sub SinSigeElTraspasoDeConsumosQuedaAnotadoComoError()
        Using f = Formulario()
            f.dtLog = New DataTable
            f.dtLog.Columns.Add("RESULTADO")
            f.dtLog.Rows.Add()
            ' The transfer writes its outcome to row iLogTraspaso of dtLog, so a one-row log with
            ' a RESULTADO column is enough.
            f.iLogTraspaso = 0
            Llamar(f, "TraspasarConsumosAltas", Cups1, 7, "20", True)
            Assert.StartsWith("Error", CStr(f.dtLog.Rows(0)("RESULTADO")))
            ' A failed transfer must leave traspasadoEste False.
            Assert.False(CBool(Campo(f, "traspasadoEste")))
        End Using
    End Sub

    <Fact>
    Public Sub LaBusquedaLopdPorNombreAplicaTambienLosDemasFiltros()
        Using f = Formulario()
            Dim buscar = Function(dis As String, cp As String, ciudad As String)
                             f.txtFiltroNombreV1.Text = "garcia"
                             f.txtDisV1.Text = dis
                             f.txtFiltroCPV1.Text = cp
                             f.txtFiltroCiudadV1.Text = ciudad
                             Llamar(f, "cargarDatosV1")
                             Return f.toddoV1.Paginas(0).Abonados.Select(Function(a) a.CUPS).ToArray()
                         End Function
            ' Cups1 is in 46001 with DISTRIBUIDORA A, so the name search keeps it only while the
            ' CP, city and distributor filters agree.
            Assert.Equal({Cups1}, buscar("", "46001", ""))
            Assert.Empty(buscar("", "28001", "MADRID"))
            Assert.Empty(buscar("DISTRIBUIDORA B", "", ""))
        End Using
    End Sub

    <Fact>
    Public Sub UnaBusquedaLopdNuevaEmpiezaEnSuPrimeraPagina()
        Using f = Formulario()
            f.txtFiltroNombreV1.Text = "garcia"
            Llamar(f, "cargarDatosV1")
            ' Page 1 is left over from an earlier search. Finishing a new search must show the
            ' first page again, labelled "Página 1 de 1".
            f.paginaMostradaV1 = 1
            Assert.Empty(Mensajes(Sub() Llamar(f, "BuscarExcelBGV1_RunWorkerCompleted", Nothing, Nothing)))
            Assert.Equal("Página 1 de 1", f.lblPaginaV1.Text)
            Assert.Same(f.toddoV1.Paginas(0).Abonados, f.gridDatosV1.DataSource)
        End Using
    End Sub

    <Fact>
    Public Sub LaBusquedaLopdPorTarifaSeDetieneAlCancelar()
        Using f = Formulario()
            ' Cancellation is requested before the search starts. The tariff search sees it and
            ' stops, leaving Paginas unset.
            f.CargarGridBGV1.CancelAsync()
            f.txtTarifaV1.Text = "2.0TD"
            Llamar(f, "cargarDatosV1")
            Assert.Null(f.toddoV1.Paginas)
        End Using
    End Sub

    <Fact>
    Public Sub SiLaHojaExcelNoSePuedeLeerNoSeMuestraLaBusquedaAnterior()
        Using f = Formulario()
            f.txtFiltroCP.Text = "46001"
            Llamar(f, "cargarDatos")
            ' Called directly with no sheet chosen, the worker shows one message. Its completion
            ' must then show no matches instead of the two points from the earlier search.
            Assert.Single(Mensajes(Sub() Llamar(f, "BuscarExcelBG_DoWork", Nothing, Nothing)))
            Mensajes(Sub() Llamar(f, "BuscarExcelBG_RunWorkerCompleted", Nothing, Nothing))
            Assert.Equal("0 coincidencias", f.lblTotal.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SiLaHojaExcelDelTraspasoNoSePuedeLeerSeAvisa()
        Using f = Formulario()
            Assert.Single(Mensajes(Sub() Llamar(f, "ImportarExcelBG_DoWork", Nothing, Nothing)))
        End Using
    End Sub

    <Fact>
    Public Sub ElDetalleAvisaSiNoPuedeLeerLosConsumos()
        Using f = Formulario()
            f.txtFiltroCUPS.Text = Cups1
            Llamar(f, "cargarDatos")
            Llamar(f, "cargarPagina", f.toddo, 0, False)
            f.gridDatos.Bookmark = 0
            ' Consumos.tsv is removed only after the search, so the detail fails only when reading
            ' consumption, and its one message names that file.
            File.Delete(Path.Combine(almacen, "SIPS", "Consumos.tsv"))
            Assert.Contains("Consumos", Assert.Single(Mensajes(Sub() Llamar(f, "gridDatos_DoubleClick", Nothing, Nothing))))
        End Using
    End Sub

    <Fact>
    Public Sub UnNumeroDeResultadosFueraDeRangoSeRechaza()
        Using f As New FormSIPS
            ' 3000000000 is larger than Integer.MaxValue (2147483647), so the value is refused,
            ' and NResultados stays at 10000.
            f.txtNResultados.Text = "3000000000"
            Assert.Equal({"El parámetro no es correcto"}, Mensajes(Sub() Llamar(f, "btnGuardarConfigurar_Click", Nothing, EventArgs.Empty)))
            Assert.Equal(10000, f.NResultados)
        End Using
    End Sub

    ''' <summary>A failed listing leaves no pages (its worker shows the error itself); the tab is unlocked all the same.</summary>
    <Fact>
    Public Sub ElListadoSinPaginasDesbloqueaLaPestana()
        Using f As New FormSIPS
            Llamar(f, "bloquearTabTraspasoV1", True)
            ' Result, error and cancellation are all empty, as after a listing that produced no
            ' pages.
            Mensajes(Sub() Llamar(f, "ListaMunicipiosBG_RunWorkerCompleted", Nothing, New System.ComponentModel.RunWorkerCompletedEventArgs(Nothing, Nothing, False)))
            Assert.True(f.BuscarV1.Enabled)
            Assert.True(f.btnSiguienteV1.Enabled)
        End Using
    End Sub

End Class
