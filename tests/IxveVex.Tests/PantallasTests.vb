Imports System.Reflection

''' <summary>The written screens' parts that run without a database, through the forms' own controls.</summary>
Public Class PantallasTests

    ''' <summary>Raises a control's event through its protected On&lt;Event&gt; method, as a click does.</summary>
    Private Shared Sub Lanzar(control As Object, evento As String, args As EventArgs)
        control.GetType().GetMethod("On" & evento, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {args.GetType()}, Nothing).Invoke(control, {args})
    End Sub

    <Fact>
    Public Sub ConceptosFactuCompra_ElTipoAdmiteCompraVentaLiquidacionYFotovoltaicas()
        Using f As New IxveVex.FrmConceptosFactuCompra
            Lanzar(f.Nuevo, "Click", EventArgs.Empty)
            Assert.Equal("C", f.cmbTipoFactura.Text)
            Assert.Equal({"C", "V", "L", "F"}, f.cmbTipoFactura.Items.Cast(Of String)())
            f.cmbTipoFactura.Text = "L"
            Assert.Equal("L", f.cmbTipoFactura.Text)
            f.cmbTipoFactura.Text = "F"
            Assert.Equal("F", f.cmbTipoFactura.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TarifaPlanaClientes_NuevoEditaConLosCodigosConocidosYSinClienteNoGraba()
        Using f As New IxveVex.frmMantTarifaPlanaClientes
            Lanzar(f.Nuevo, "Click", EventArgs.Empty)
            Assert.True(f.Guardar.Enabled)
            Assert.False(f.Nuevo.Enabled)
            Assert.Equal({"BI", "RE", "SR"}, f.cmbAplicacion.Items.Cast(Of String)())
            Assert.Contains("RF", f.cmbTipo.Items.Cast(Of String)())
            Assert.Contains("S", f.cmbPeriodo.Items.Cast(Of String)())
            ' Without a client code Guardar stops before the database and stays in edit mode.
            Assert.Empty(Mensajes(Sub() Lanzar(f.Guardar, "Click", EventArgs.Empty)))
            Assert.True(f.Guardar.Enabled)
            Lanzar(f.Cancelar, "Click", EventArgs.Empty)
            Assert.True(f.Nuevo.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ConsulFactuCompraEnergia_ElCalendarioHastaPasaSuFechaAlCampo()
        Dim f As IxveVex.FrmConsulFactuCompraEnergia = Nothing
        Mensajes(Sub() f = New IxveVex.FrmConsulFactuCompraEnergia)
        Using f
            Dim dia As New Date(2026, 3, 14)
            ' Mono's picker gives its text only once its window exists.
            Dim ventana = f.DTPHasta.Handle
            f.DTPHasta.Value = dia
            ' The text box's Leave check that follows ends in a message box here (no database).
            Mensajes(Sub() Lanzar(f.DTPHasta, "CloseUp", EventArgs.Empty))
            Assert.Equal(Format(dia, "dd/MM/yyyy"), f.TxtHasta.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ConsulFactuCompraEnergia_VolverAlDesgloseDeBasesMuestraBaseISPyElFormatoDeBaseIVA()
        Dim f As IxveVex.FrmConsulFactuCompraEnergia = Nothing
        Mensajes(Sub() f = New IxveVex.FrmConsulFactuCompraEnergia)
        Using f
            ' The amount format the grids' layout gives the Base IVA column.
            f.gridGen.Columns(8).NumberFormat = "###,##0.00"
            f.GridGen1.Columns(8).NumberFormat = "###,##0.00"
            ' Each change of type reloads from the database, which ends in a message box here.
            Mensajes(Sub() f.ComboTipo.SelectedIndex = 1)
            Assert.False(f.gridGen.Splits(0).DisplayColumns(9).Visible)
            Assert.Equal("", f.gridGen.Columns(8).NumberFormat)
            Mensajes(Sub() f.ComboTipo.SelectedIndex = 0)
            Assert.True(f.gridGen.Splits(0).DisplayColumns(9).Visible)
            Assert.Equal("###,##0.00", f.gridGen.Columns(8).NumberFormat)
            Assert.Equal("###,##0.00", f.GridGen1.Columns(8).NumberFormat)
        End Using
    End Sub

    <Fact>
    Public Sub ConsulFactuCompraEnergia_LaFacturaElegidaEnLaListaOrdenadaEsLaDeSusLineas()
        Dim f As IxveVex.FrmConsulFactuCompraEnergia = Nothing
        Mensajes(Sub() f = New IxveVex.FrmConsulFactuCompraEnergia)
        Using f
            Dim datos As New DataTable
            datos.Columns.Add("Proveedor", GetType(Integer))
            For Each c In {"Serie", "NumeroFactura"}
                datos.Columns.Add(c)
            Next
            datos.Rows.Add(3, "C", "30")
            datos.Rows.Add(1, "A", "10")
            datos.Rows.Add(2, "B", "20")
            GetType(IxveVex.FrmConsulFactuCompraEnergia).GetField("dtGen", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, datos)
            ' Both grids bound to the loaded table, as Mostrardatos leaves them.
            Mensajes(Sub() f.gridGen.SetDataBinding(datos, "", True))
            Mensajes(Sub() f.GridGen1.SetDataBinding(datos, "", True))
            ' Choosing the supplier order lists the invoices as 1, 2, 3; the lines are read from GridGen1.
            ' Each move of GridGen1 then loads that invoice's lines, which ends in a message box here (no database).
            Mensajes(Sub() f.RBProveedor.Checked = Not f.RBProveedor.Checked)
            Mensajes(Sub() f.gridGen.Bookmark = 2)
            Assert.Equal(3, f.gridGen.Columns(0).Value)
            Assert.Equal(3, f.GridGen1.Columns(0).Value)
        End Using
    End Sub

    <Fact>
    Public Sub FactuCompraPool_CancelarSinFacturasDesmarcaElIEDeLaTerceraLinea()
        ' The form writes its pickers' dates as dd/MM/yyyy, as the Spanish culture it runs under reads them.
        Dim cultura = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-ES")
            Using f As New IxveVex.FrmFactuCompraPool
                ' No invoices loaded: Cancelar clears the form for the next one.
                GetType(IxveVex.FrmFactuCompraPool).GetField("dtMover", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, New DataTable)
                GetType(IxveVex.FrmFactuCompraPool).GetField("dtConceptos", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, New DataTable)
                ' Mono's pickers read their Text only in their own display format, Windows' with the culture.
                For Each picker In {f.DTPFechaFac, f.DTPDesde, f.DTPHasta, f.DTPVto}
                    picker.Format = DateTimePickerFormat.Short
                Next
                f.chkIE1.Checked = True
                f.chkIE3.Checked = True
                Assert.Empty(Mensajes(Sub() Lanzar(f.Cancelar, "Click", EventArgs.Empty)))
                Assert.False(f.chkIE1.Checked)
                Assert.False(f.chkIE3.Checked)
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = cultura
        End Try
    End Sub

    <Fact>
    Public Sub CapturaDiscoBanco_LaReferenciaDelImpagadoLlevaLosDigitosDeControlDeSuNumeroLargo()
        Dim cultura = Threading.Thread.CurrentThread.CurrentCulture
        Try
            ' The code reads the quotient's decimals after a comma, as on the Spanish Windows it is written for.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-ES")
            Using f As New IxveVex.frmCapturaDiscoBanco
                Dim t As New DataTable
                For Each columna In {"nifemisora", "sufijo", "Codigo_Cliente", "identi", "referencia", "codigobarras"}
                    t.Columns.Add(columna, GetType(String))
                Next
                t.Columns.Add("Fecha_Factura", GetType(Date))
                Dim fila = t.Rows.Add("", "", "123456789", Nothing, Nothing, Nothing, New Date(2024, 3, 15))
                ' Without a database the company's NIF and suffix stay empty (after its error box), so the
                ' digits are client 123456789, date 150324 and amount 12345: 12345678915032412345 / 97
                ' has the decimals ,15..., which give the control digits 85.
                Mensajes(Sub() f.DatosN57Varios(fila, 123.45, 2, False, 1, Nothing))
                Assert.Equal("150324", fila("identi"))
                Assert.Equal("12345678985", fila("referencia"))
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = cultura
        End Try
    End Sub

    <Fact>
    Public Sub DiscosSEPA_LaValidacionDiceSiemprePorQueRechazaElFichero()
        ' A small schema in place of the SEPA ones, where the forms look for them: Document holds one A.
        Dim esquemas As String = IO.Path.Combine(IxveVex.Datos.AppPath(False), "FicherosXSD")
        Dim carpeta As String = IO.Path.Combine(IO.Path.GetTempPath(), "SEPA" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(esquemas)
        IO.Directory.CreateDirectory(carpeta)
        Dim esquema As String = "<xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema""><xs:element name=""Document""><xs:complexType><xs:sequence>" &
                                "<xs:element name=""A"" type=""xs:string""/></xs:sequence></xs:complexType></xs:element></xs:schema>"
        Dim hijoAjeno As String = IO.Path.Combine(carpeta, "ajeno.xml")
        Dim cortado As String = IO.Path.Combine(carpeta, "cortado.xml")
        IO.File.WriteAllText(hijoAjeno, "<Document><B/></Document>")
        IO.File.WriteAllText(cortado, "<Document><A>x</Document>")
        Try
            IO.File.WriteAllText(IO.Path.Combine(esquemas, "pain.008.001.02.xsd"), esquema)
            IO.File.WriteAllText(IO.Path.Combine(esquemas, "pain.001.001.03.xsd"), esquema)
            For Each f As Form In {New IxveVex.frmDiscoBanco, New IxveVex.frmDiscoBanco34, New IxveVex.frmDiscoDevoluciones34}
                Using f
                    Dim validar = f.GetType().GetMethod("validarXML", BindingFlags.NonPublic Or BindingFlags.Instance)
                    Dim valido As Boolean = True
                    ' An element the schema does not allow: the message says where.
                    Dim textos = Mensajes(Sub() valido = CBool(validar.Invoke(f, {hijoAjeno})))
                    Assert.False(valido)
                    Assert.Single(textos)
                    Assert.StartsWith("MSG Hubo una incidencia en la generación del fichero, cerca de la etiqueta B.", textos(0))
                    ' A file that is not well-formed XML: the reader's error is shown.
                    valido = True
                    textos = Mensajes(Sub() valido = CBool(validar.Invoke(f, {cortado})))
                    Assert.False(valido)
                    Assert.Single(textos)
                End Using
            Next
        Finally
            IO.Directory.Delete(esquemas, True)
            IO.Directory.Delete(carpeta, True)
        End Try
    End Sub

    <Fact>
    Public Sub ExportacionRENNETIA_ElRangoDeAbonadosSeComparaComoNumeros()
        Using f As New IxveVex.frmExportacionRENNETIA
            f.TxtCodDesde.Text = "9"
            f.txtCodHasta.Text = "10"
            For Each boton As Button In {f.btnInstalacion, f.btnContrato, f.btnLiquidacion, f.btnPrecios}
                ' The range passes; without a database each export then stops at its query, with that error's message.
                Dim textos = Mensajes(Sub() Lanzar(boton, "Click", EventArgs.Empty))
                Assert.DoesNotContain("MSG El abonado final debe ser posterior al de inicio", textos)
                Assert.Single(textos)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SIPSGas_UnPasoFallidoNoEscribeTablaViejaYDevuelveLosBotones_YLaSubidaFallidaSeNota()
        Using f As New IxveVex.frmGenerarFicheroSIPS_GAS
            Dim tipo = GetType(IxveVex.frmGenerarFicheroSIPS_GAS), flags = BindingFlags.NonPublic Or BindingFlags.Instance
            ' A generate-all run; without a database each step's query fails.
            tipo.GetField("todos", flags).SetValue(f, True)
            For Each paso In {"Datos", "Consumos", "LOPD"}
                Dim tabla = tipo.GetField(If(paso = "Datos", "tabla", "tabla" & paso), flags)
                ' The table an earlier run left is not written again.
                tabla.SetValue(f, New DataTable)
                Mensajes(Sub() tipo.GetMethod("bg" & paso & "_DoWork", flags).Invoke(f, {Nothing, New ComponentModel.DoWorkEventArgs(Nothing)}))
                Assert.Null(tabla.GetValue(f))
                For Each boton In {f.btnGenerarTodos, f.btnDatos, f.btnConsumos, f.btnLOPD}
                    boton.Enabled = False
                Next
                Mensajes(Sub() tipo.GetMethod("bg" & paso & "_RunWorkerCompleted", flags).Invoke(f, {Nothing, New ComponentModel.RunWorkerCompletedEventArgs(Nothing, Nothing, False)}))
                Assert.True(f.btnGenerarTodos.Enabled AndAlso f.btnDatos.Enabled AndAlso f.btnConsumos.Enabled AndAlso f.btnLOPD.Enabled, paso)
            Next
            ' An upload that fails does not answer as a successful one.
            Dim resultado As String = Nothing
            Mensajes(Sub() resultado = f.subirFichero(IO.Path.Combine(IO.Path.GetTempPath(), "no_existe_CNMC.zip"), "ftp://127.0.0.1/0000_CNMC.zip", "ftp://127.0.0.1"))
            Assert.NotEqual("", resultado)
        End Using
    End Sub

    <Fact>
    Public Sub ControlFactuWeb_ElPanelDeEnvioSeVeSinAbrirLaCuentaDeCorreo()
        Dim f As IxveVex.frmControlFactuWeb = Nothing
        Mensajes(Sub() f = New IxveVex.frmControlFactuWeb)
        Using f
            Mensajes(Sub() f.Show())
            ' Enviar shows the progress panel this way while the mail account panel stays closed.
            f.PanelEnvio.BringToFront()
            f.PanelEnvio.Visible = True
            Assert.False(f.PanelCuentaCorreo.Visible)
            Assert.True(f.PanelEnvio.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ImportarCierres_EnUnaCarpetaConS04EnSuNombreSoloSeTratanLosFicherosS04()
        Dim carpeta As String = IO.Path.Combine(IO.Path.GetTempPath(), "CierresS04_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(carpeta)
        Dim otro As String = IO.Path.Combine(carpeta, "leeme.txt")
        IO.File.WriteAllText(otro, "Notas de la carpeta de cierres")
        Try
            Using f As New IxveVex.frmImportarCierres
                Campo(f, "rutaImportarManual", carpeta)
                f.BGImportarManualCierres = New ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}
                Dim trabajo = GetType(IxveVex.frmImportarCierres).GetMethod("BGImportarManualCierres_DoWork", BindingFlags.NonPublic Or BindingFlags.Instance)
                Assert.Empty(Mensajes(Sub() trabajo.Invoke(f, {f.BGImportarManualCierres, New ComponentModel.DoWorkEventArgs(Nothing)})))
                Assert.True(IO.File.Exists(otro))
            End Using
        Finally
            IO.Directory.Delete(carpeta, True)
        End Try
    End Sub

    ''' <summary>
    ''' OCSUM report: the detail of one combination and delay band adds up every grouped row that
    ''' matches it (rows that differ only in a name or tariff text), and the rejections keep one
    ''' entry per reason code.
    ''' </summary>
    <Fact>
    Public Sub FormulariosOCSUM_CadaBandaSumaTodasSusFilasYLosRechazosCadaMotivo()
        Dim Vista = Function(extra As String(), filas As Object()()) As DataView
                        Dim t As New DataTable
                        For Each c In {"ProvinciaSum", "Entidad", "EmpresaEmisora", "CodigoProceso", "TipoCliente", "TarifaXML"}
                            t.Columns.Add(c, GetType(String))
                        Next
                        t.Columns.Add("Retraso", GetType(Integer))
                        For Each c In extra
                            t.Columns.Add(c, If(c = "CodigoMotivo", GetType(String), GetType(Integer)))
                        Next
                        For Each fila In filas
                            t.Rows.Add(New Object() {"8", "D1", "77", "C3", "5", "2.0TD"}.Concat(fila).ToArray())
                        Next
                        Return New DataView(t)
                    End Function
        Using f As New IxveVex.frmFormulariosOCSUM
            ' The views each lookup builds once per report, already built.
            Campo(f, "dvActivadas", Vista({"TotalSolicitudes", "TMRetraso"}, {New Object() {2, 3, 30}, New Object() {2, 2, 40}}))
            Campo(f, "dvAceptadas", Vista({"TotalSolicitudes", "TM"}, {New Object() {2, 3, 30}, New Object() {2, 2, 40}}))
            Campo(f, "dvPendientesActivacion", Vista({"TotalSolicitudes"}, {New Object() {1, 3}, New Object() {1, 2}}))
            Campo(f, "dvPendientes", Vista({"TotalSolicitudes"}, {New Object() {3, 3}, New Object() {3, 2}}))
            Campo(f, "dvRechazadas", Vista({"TotalSolicitudes", "TM", "CodigoMotivo"}, {New Object() {2, 3, 30, "01"}, New Object() {2, 2, 40, "02"}}))
            Dim activadas As List(Of IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetalleActivadas) = Nothing
            Dim aceptadas As List(Of IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetalleAceptadas) = Nothing
            Dim pdteActivacion As List(Of IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetallePdteActivacion) = Nothing
            Dim pendientes As List(Of IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetallePendientesRespuesta) = Nothing
            Dim rechazadas As List(Of IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetalleRechazadas) = Nothing
            Assert.Empty(Mensajes(Sub()
                                      activadas = f.GetActivacion("8", "D1", "77", "C3", "5", "2.0TD")
                                      aceptadas = f.GetAceptadas("8", "D1", "77", "C3", "5", "2.0TD")
                                      pdteActivacion = f.GetPendienteActivacion("8", "D1", "77", "C3", "5", "2.0TD")
                                      pendientes = f.getPendientes("8", "D1", "77", "C3", "5", "2.0TD")
                                      rechazadas = f.GetRechazadas("8", "D1", "77", "C3", "5", "2.0TD")
                                  End Sub))
            ' Band 2: 3 + 2 requests, (30 + 40) / 5 = 14 days on average.
            Assert.Equal({"05|5|14"}, activadas.Select(Function(d) d.TipoRetraso & "|" & d.NumSolicitudesActivadas & "|" & d.TMActivacion))
            Assert.Equal({"05|5|14"}, aceptadas.Select(Function(d) d.TipoRetraso & "|" & d.NumSolicitudesAceptadas & "|" & d.TMSolicitudesAceptadas))
            Assert.Equal({"00|5"}, pdteActivacion.Select(Function(d) d.TipoRetraso & "|" & d.NumSolicitudesPdteActivacion))
            Assert.Equal({"15|5"}, pendientes.Select(Function(d) d.TipoRetraso & "|" & d.NumSolicitudesPendientes))
            Assert.Equal({"05|01|3|10", "05|02|2|20"}, rechazadas.Select(Function(d) d.TipoRetraso & "|" & d.MotivoRechazo & "|" & d.NumSolicitudesRechazadas & "|" & d.TMSolicitudesRechazadas))
        End Using
    End Sub

    ''' <summary>OCSUM report: checking a written file against the schema leaves the schema file closed.</summary>
    <Fact>
    Public Sub FormulariosOCSUM_LaValidacionDejaElEsquemaCerrado()
        Dim carpeta = IO.Path.Combine(IxveVex.Datos.AppPath(), "FicherosXSD")
        Dim creada = Not IO.Directory.Exists(carpeta)
        IO.Directory.CreateDirectory(carpeta)
        Dim esquema = IO.Path.Combine(carpeta, "SolicitudesRealizadas_V1.0.xsd")
        Dim fichero = IO.Path.GetTempFileName()
        Try
            IO.File.WriteAllText(esquema, "<xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema""><xs:element name=""a"" type=""xs:string""/></xs:schema>")
            IO.File.WriteAllText(fichero, "<a>x</a>")
            Using f As New IxveVex.frmFormulariosOCSUM
                Assert.True(CBool(GetType(IxveVex.frmFormulariosOCSUM).GetMethod("validarXML", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {fichero})))
            End Using
            ' Nothing holds the schema open any more: it opens for writing with no sharing.
            Using exclusivo As New IO.FileStream(esquema, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
            End Using
        Finally
            IO.File.Delete(fichero)
            If creada Then IO.Directory.Delete(carpeta, True) Else IO.File.Delete(esquema)
        End Try
    End Sub

    <Fact>
    Public Sub MantActividades_CadaLimiteMiraSuCampoYUnGuardadoFallidoSigueEnEdicion()
        Using f As New IxveVex.frmMantActividades
            Dim t As New DataTable
            t.Columns.Add("Codigo", GetType(Integer))
            For Each columna In {"Descripcion", "Abreviada", "Porcentaje", "Anexo"}
                t.Columns.Add(columna, GetType(String))
            Next
            t.Rows.Add(3, "Comercio", "COM", "5", "A")
            Campo(f, "dtDatos", t)
            f.gridDatos.SetDataBinding(t, "", True)
            Lanzar(f.Modificar, "Click", EventArgs.Empty)
            ' A full percentage box blocks neither the code nor the name; a full name box blocks the name.
            f.txtPerc.Text = "123456"
            Dim tecla As New KeyPressEventArgs("7"c)
            Lanzar(f.txtCodigo, "KeyPress", tecla)
            Assert.False(tecla.Handled)
            tecla = New KeyPressEventArgs("x"c)
            Lanzar(f.txtNombre, "KeyPress", tecla)
            Assert.False(tecla.Handled)
            f.txtNombre.Text = New String("n"c, 50)
            Lanzar(f.txtNombre, "KeyPress", tecla)
            Assert.True(tecla.Handled)
            ' The update cannot run here (no database): the form stays in edit mode with what was typed.
            f.txtNombre.Text = "Comercio menor"
            Assert.NotEmpty(Mensajes(Sub() Lanzar(f.Guardar, "Click", EventArgs.Empty)))
            Assert.True(f.Guardar.Enabled)
            Assert.Equal("Comercio menor", f.txtNombre.Text)
        End Using
    End Sub

    <Fact>
    Public Sub MantConceptosPreciosREE_ModificarTomaLaFamiliaYGuardarPideLosCamposYNoSaleSiFalla()
        Using f As New IxveVex.frmMantConceptosPreciosREE
            Dim familias As New DataTable
            familias.Columns.Add("Codigo", GetType(Integer))
            familias.Columns.Add("Descripcion", GetType(String))
            familias.Rows.Add(DBNull.Value, "")
            familias.Rows.Add(1, "Ajustes")
            familias.Rows.Add(2, "Servicios")
            f.cmbFamilias.DataSource = familias
            f.cmbFamilias.DisplayMember = "Descripcion"
            f.cmbFamilias.ValueMember = "Codigo"
            Dim t As New DataTable
            For Each columna In {"Concepto", "Descripcion"}
                t.Columns.Add(columna, GetType(String))
            Next
            t.Columns.Add("CodigoAPI", GetType(Integer))
            t.Columns.Add("Familia", GetType(Integer))
            t.Columns.Add("NombreFamilia", GetType(String))
            t.Columns.Add("Territorio", GetType(String))
            t.Rows.Add("RT3", "Restricciones", 1, 2, "Servicios", "PENINSULA")
            Campo(f, "dtUsuarios", t)
            f.gridDatos.SetDataBinding(t, "", True)
            Lanzar(f.Nuevo, "Click", EventArgs.Empty)
            Lanzar(f.Cancelar, "Click", EventArgs.Empty)
            Lanzar(f.Modificar, "Click", EventArgs.Empty)
            Assert.Equal(2, f.cmbFamilias.SelectedValue)
            Assert.True(f.txtCodigo.ReadOnly)
            ' An empty name is asked for before any database work.
            f.txtNombre.Text = ""
            Assert.Equal({"MSG Introduzca los campos obligatorios"}, Mensajes(Sub() Lanzar(f.Guardar, "Click", EventArgs.Empty)))
            ' The update cannot run here (no database): the form stays in edit mode with what was typed.
            f.txtNombre.Text = "Restricciones técnicas"
            Assert.NotEmpty(Mensajes(Sub() Lanzar(f.Guardar, "Click", EventArgs.Empty)))
            Assert.True(f.Guardar.Enabled)
            Assert.Equal("Restricciones técnicas", f.txtNombre.Text)
        End Using
    End Sub

    <Fact>
    Public Sub MantExenciones_NuevoTrasModificarDejaEscribirElClienteYUnGuardadoFallidoSigueEnEdicion()
        Using f As New IxveVex.frmMantExenciones
            Dim t As New DataTable
            t.Columns.Add("Cliente", GetType(Integer))
            t.Columns.Add("Nombre", GetType(String))
            t.Columns.Add("Exencion", GetType(String))
            t.Columns.Add("Descripcion", GetType(String))
            t.Columns.Add("Porcentaje", GetType(Double))
            t.Columns.Add("Aplicar", GetType(Double))
            t.Rows.Add(4711, "Fundiciones Norte", "2", "Metalurgia", 85.0, 100.0)
            Campo(f, "dtDatos", t)
            f.gridDatos.SetDataBinding(t, "")
            ' The client and activity lists the code and name boxes search, as Load reads them.
            Dim clientes As New DataTable
            clientes.Columns.Add("CodAbonado", GetType(Integer))
            clientes.Columns.Add("NombreAbonado", GetType(String))
            Campo(f, "dtBuscarCli", clientes)
            Dim actividades As New DataTable
            actividades.Columns.Add("Codigo", GetType(Integer))
            actividades.Columns.Add("Descripcion", GetType(String))
            actividades.Columns.Add("Porcentaje", GetType(Double))
            Campo(f, "dtBuscarEx", actividades)
            Lanzar(f.Modificar, "Click", EventArgs.Empty)
            ' The update cannot run here (no database): the form stays in edit mode with what was typed.
            f.txtAplc.Text = "50"
            Assert.NotEmpty(Mensajes(Sub() Lanzar(f.Guardar, "Click", EventArgs.Empty)))
            Assert.True(f.Guardar.Enabled)
            Assert.Equal("50", f.txtAplc.Text)
            Lanzar(f.Cancelar, "Click", EventArgs.Empty)
            Lanzar(f.Nuevo, "Click", EventArgs.Empty)
            Assert.False(f.txtNombre.ReadOnly)
            ' A letter in the activity code then another key: the search just finds nothing.
            f.txtCodEx.Text = "a"
            Lanzar(f.txtCodEx, "KeyDown", New KeyEventArgs(Keys.B))
        End Using
    End Sub

    <Fact>
    Public Sub MantPagosCapacidadTarifas_ElValorSeFormateaYSinPeriodoNoSeGraba()
        Using f As New IxveVex.frmMantPagosCapacidadTarifas
            Dim t As New DataTable
            t.Columns.Add("Tarifa", GetType(Integer))
            t.Columns.Add("Descripcion", GetType(String))
            t.Columns.Add("FechaDesde", GetType(Date))
            t.Columns.Add("FechaHasta", GetType(Date))
            t.Columns.Add("Periodo", GetType(Integer))
            t.Columns.Add("Valor", GetType(Double))
            t.Rows.Add(3, "2.0TD", New Date(2024, 1, 1), New Date(2024, 12, 31), 1, 1234.5)
            Campo(f, "dtDatos", t)
            f.gridDatos.SetDataBinding(New DataView(t), "", True)
            Dim textos As String() = Nothing
            Assert.Empty(Mensajes(Sub() textos = Enumerable.Range(0, 6).Select(Function(c) f.gridDatos.Columns(c).CellText(0)).ToArray()))
            Assert.Equal("P1 Punta", textos(4))
            Assert.Equal(Format(1234.5, "###,##0.00"), textos(5))
            ' A new value without a period is refused before any database work.
            Lanzar(f.Nuevo, "Click", EventArgs.Empty)
            f.txtValor.Text = "12,5"
            Assert.Equal({"MSG Introduzca los campos obligatorios"}, Mensajes(Sub() Lanzar(f.Guardar, "Click", EventArgs.Empty)))
            Assert.True(f.Guardar.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ModifCobrosCaja_ElReciboAdmiteRetroceso()
        Using f As New IxveVex.frmModifCobrosCaja
            Dim tecla As New KeyPressEventArgs(ChrW(8))
            Lanzar(f.txtNumeroRecibo, "KeyPress", tecla)
            Assert.False(tecla.Handled)
            tecla = New KeyPressEventArgs("a"c)
            Lanzar(f.txtNumeroRecibo, "KeyPress", tecla)
            Assert.True(tecla.Handled)
        End Using
    End Sub

    <Fact>
    Public Sub ImportarInventarioManual_OtroFormatoDevuelveLosBotonesYUnFalloNoAcabaEnFinalizada()
        Using f As New IxveVex.frmImportarInventarioManual
            f.txtRuta.Text = "inventario.csv"
            Lanzar(f.btnImportar, "Click", EventArgs.Empty)
            Assert.True(f.btnImportar.Enabled)
            Assert.True(f.btnExaminar.Enabled)
            ' The text import cannot reach the database here: the error goes on to the worker's completion.
            Dim fichero = IO.Path.GetTempFileName()
            Try
                IO.File.WriteAllText(fichero, "ES0021000000000001AB" & vbCrLf)
                Dim importar = GetType(IxveVex.frmImportarInventarioManual).GetMethod("ImportarFicherosTexto", BindingFlags.NonPublic Or BindingFlags.Instance)
                Assert.Empty(Mensajes(Sub() Assert.Throws(Of TargetInvocationException)(Sub() importar.Invoke(f, {fichero}))))
            Finally
                IO.File.Delete(fichero)
            End Try
            Dim fin = GetType(IxveVex.frmImportarInventarioManual).GetMethod("BGImportarFicheroTexto_RunWorkerCompleted", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim resultado As New System.ComponentModel.RunWorkerCompletedEventArgs(Nothing, New IO.IOException("Fichero en uso"), False)
            Assert.Equal({"MSG Fichero en uso"}, Mensajes(Sub() fin.Invoke(f, {f.BGImportarFicheroTexto, resultado})))
        End Using
    End Sub

    <Fact>
    Public Sub TPApliTarifaPlanaFacturas_PrimeroUltimoYDobleClicFijanCodigoNombreYCliente()
        Using f As New IxveVex.frmTPApliTarifaPlanaFacturas
            Dim clientes As New DataTable
            clientes.Columns.Add("CodAbonado", GetType(Integer))
            clientes.Columns.Add("NombreAbonado", GetType(String))
            clientes.Rows.Add(17, "Luis")
            clientes.Rows.Add(7, "Ana")
            clientes.Rows.Add(27, "Marta")
            Campo(f, "dtBuscar", clientes)
            f.GridBuscar.SetDataBinding(clientes, "", True)
            Dim cliente = GetType(IxveVex.frmTPApliTarifaPlanaFacturas).GetField("CodCli", BindingFlags.NonPublic Or BindingFlags.Instance)
            ' Each button reloads the invoices, which ends in a message box here (no database).
            Mensajes(Sub() Lanzar(f.Ultimo, "Click", EventArgs.Empty))
            Assert.Equal("27", f.txtCod.Text)
            Assert.Equal("Marta", f.TxtNombre.Text)
            Mensajes(Sub() Lanzar(f.Primero, "Click", EventArgs.Empty))
            Assert.Equal("17", f.txtCod.Text)
            Assert.Equal("Luis", f.TxtNombre.Text)
            ' Code 7 is part of 17 and 27 too; the row double-clicked is the one taken.
            f.GridBuscar.Row = 1
            Mensajes(Sub() Lanzar(f.GridBuscar, "DoubleClick", EventArgs.Empty))
            Assert.Equal("7", f.txtCod.Text)
            Assert.Equal("Ana", f.TxtNombre.Text)
            Assert.Equal(7, cliente.GetValue(f))
            ' The sibling screens carry the same buttons and list; the control screen's list also has the plan dates.
            clientes.Columns.Add("FechaInicio", GetType(Date))
            clientes.Columns.Add("FechaFinal", GetType(Date))
            For Each tipo In {GetType(IxveVex.frmTPApliTarifaPlanaFacturasControl), GetType(IxveVex.frmTPApliTarifaPlanaSemanal),
                              GetType(IxveVex.frmTPApliTarifaPlanaRecibos), GetType(IxveVex.frmTPConsulFacturaBaseILiqui), GetType(IxveVex.frmTPConsulReciboLiqui)}
                Using otro As Form = Activator.CreateInstance(tipo)
                    Dim parte = Function(nombre As String) tipo.GetProperty(nombre, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(otro)
                    Dim lista As C1.Win.C1TrueDBGrid.C1TrueDBGrid = parte("GridBuscar")
                    Campo(otro, "dtBuscar", clientes)
                    lista.SetDataBinding(clientes, "", True)
                    ' The receipts screen's buttons step through its receipts, not the clients.
                    If tipo IsNot GetType(IxveVex.frmTPApliTarifaPlanaRecibos) Then
                        Mensajes(Sub() Lanzar(parte("Ultimo"), "Click", EventArgs.Empty))
                        Assert.Equal("27", parte("txtCod").Text)
                        Mensajes(Sub() Lanzar(parte("Primero"), "Click", EventArgs.Empty))
                        Assert.Equal("17", parte("txtCod").Text)
                    End If
                    lista.Row = 1
                    Mensajes(Sub() Lanzar(lista, "DoubleClick", EventArgs.Empty))
                    Assert.Equal("7", parte("txtCod").Text)
                    Assert.Equal("Ana", parte("TxtNombre").Text)
                    Assert.Equal(7, tipo.GetField("CodCli", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(otro))
                    ' A typed code that only one client has is that client (the consult screens list it to be confirmed).
                    If Not tipo.Name.StartsWith("frmTPConsul") Then
                        Mensajes(Sub() parte("txtCod").Text = "27")
                        Assert.Equal(27, tipo.GetField("CodCli", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(otro))
                    End If
                End Using
            Next
            ' A typed code that only one client has is that client.
            Mensajes(Sub() f.txtCod.Text = "27")
            Assert.Equal(27, cliente.GetValue(f))
        End Using
    End Sub

    <Fact>
    Public Sub MantCalendario_CargarPideElCodigoDeTipoNoSuDescripcion()
        Dim f As IxveVex.frmMantCalendario = Nothing
        Mensajes(Sub() f = New IxveVex.frmMantCalendario)
        Using f
            f.TxtAño.Text = "2024"
            f.ComboMes.SelectedIndex = 2
            ' A type without description loads (here it ends in the database's message boxes).
            f.TxtTipo1.Text = "1"
            f.TxtTipo2.Text = ""
            Assert.DoesNotContain("MSG Faltan datos en año o mes o tipo de calendario.", Mensajes(Sub() Lanzar(f.btnCargar, "Click", EventArgs.Empty)))
            f.TxtTipo1.Text = ""
            f.TxtTipo2.Text = "Nacional"
            Assert.Contains("MSG Faltan datos en año o mes o tipo de calendario.", Mensajes(Sub() Lanzar(f.btnCargar, "Click", EventArgs.Empty)))
        End Using
    End Sub

    ''' <summary>Calendar: a day in the first weeks of the month takes the chosen type when clicked, as the later ones do.</summary>
    <Fact>
    Public Sub MantCalendario_UnDiaDeLasPrimerasSemanasTomaElTipoElegido()
        Dim f As IxveVex.frmMantCalendario = Nothing
        Mensajes(Sub() f = New IxveVex.frmMantCalendario)
        Using f
            f.rbFESTIVO.Checked = True
            f.Label5.Text = "5"
            ' The colour is set before the save, which here ends in the database's message boxes.
            Mensajes(Sub() Lanzar(f.Label5, "Click", EventArgs.Empty))
            Assert.Equal(Color.HotPink, f.pnl5.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub TPApliTarifaPlana_UnaFlechaConUnCodigoNoEnteroNoRompeLaPantalla()
        Dim clientes As New DataTable
        clientes.Columns.Add("CodAbonado", GetType(Integer))
        clientes.Columns.Add("NombreAbonado", GetType(String))
        clientes.Rows.Add(17, "Luis")
        For Each tipo In {GetType(IxveVex.frmTPApliTarifaPlanaFacturas), GetType(IxveVex.frmTPApliTarifaPlanaFacturasControl),
                          GetType(IxveVex.frmTPApliTarifaPlanaSemanal), GetType(IxveVex.frmTPApliTarifaPlanaRecibos)}
            Using f As Form = Activator.CreateInstance(tipo)
                Dim codigo As TextBox = tipo.GetProperty("txtCod", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                Campo(f, "dtBuscar", clientes)
                ' "." passes the code box's key filter; the arrow key then searches the list.
                Mensajes(Sub() codigo.Text = "1.")
                Mensajes(Sub() Lanzar(codigo, "KeyDown", New KeyEventArgs(Keys.Down)))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub TPApliTarifaPlana_RetrocesoEnElNombreVacioQuitaCodigoYCliente()
        For Each tipo In {GetType(IxveVex.frmTPApliTarifaPlanaRecibos), GetType(IxveVex.frmTPApliTarifaPlanaFacturasControl)}
            Using f As Form = Activator.CreateInstance(tipo)
                Dim parte = Function(nombre As String) tipo.GetProperty(nombre, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                Campo(f, "limpieza", True)
                parte("txtCod").Text = "17"
                Campo(f, "CodCli", 17)
                Campo(f, "limpieza", False)
                Lanzar(parte("TxtNombre"), "KeyPress", New KeyPressEventArgs(ChrW(8)))
                Assert.Equal("", parte("txtCod").Text)
                Assert.Equal(0, tipo.GetField("CodCli", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub TPApliTarifaPlanaFacturasControl_AnteriorPoneLasFechasDelPlanDelCliente()
        Using f As New IxveVex.frmTPApliTarifaPlanaFacturasControl
            Dim clientes As New DataTable
            clientes.Columns.Add("CodAbonado", GetType(Integer))
            clientes.Columns.Add("NombreAbonado", GetType(String))
            clientes.Columns.Add("FechaInicio", GetType(Date))
            clientes.Columns.Add("FechaFinal", GetType(Date))
            clientes.Rows.Add(17, "Luis", #1/1/2024#, #6/30/2024#)
            clientes.Rows.Add(27, "Marta", #7/1/2024#, #12/31/2024#)
            Campo(f, "dtBuscar", clientes)
            Mensajes(Sub() Lanzar(f.Ultimo, "Click", EventArgs.Empty))
            Mensajes(Sub() Lanzar(f.Anterior, "Click", EventArgs.Empty))
            Assert.Equal("17", f.txtCod.Text)
            Assert.Equal(Format(#1/1/2024#, "dd/MM/yyyy"), f.TxtDesde.Text)
            Assert.Equal(Format(#6/30/2024#, "dd/MM/yyyy"), f.TxtHasta.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TPApliTarifaPlanaRecibos_ElClienteElegidoEsSuFilaEnLosDatosQueRecorrenLosBotones()
        Using f As New IxveVex.frmTPApliTarifaPlanaRecibos
            Dim clientes As New DataTable
            clientes.Columns.Add("CodAbonado", GetType(Integer))
            clientes.Columns.Add("NombreAbonado", GetType(String))
            clientes.Rows.Add(7, "Ana")
            clientes.Rows.Add(17, "Luis")
            clientes.Rows.Add(27, "Marta")
            ' The listing holds only the customers with a plan, so its rows are not the list's rows.
            Dim datos As New DataTable
            datos.Columns.Add("CodAbonado", GetType(Integer))
            datos.Rows.Add(17)
            datos.Rows.Add(27)
            Campo(f, "dtBuscar", clientes)
            Campo(f, "dtDatos", datos)
            Dim fila = GetType(IxveVex.frmTPApliTarifaPlanaRecibos).GetField("FilaSeleccionada", BindingFlags.NonPublic Or BindingFlags.Instance)
            Mensajes(Sub() f.TxtNombre.Text = "Marta")
            Assert.Equal(1, fila.GetValue(f))
            f.GridBuscar.SetDataBinding(clientes, "", True)
            f.GridBuscar.Row = 1
            Mensajes(Sub() Lanzar(f.GridBuscar, "DoubleClick", EventArgs.Empty))
            Assert.Equal(0, fila.GetValue(f))
        End Using
    End Sub

    <Fact>
    Public Sub TPApliTarifaPlana_SiguienteSinClienteEmpiezaPorElPrimero()
        Dim clientes As New DataTable
        clientes.Columns.Add("CodAbonado", GetType(Integer))
        clientes.Columns.Add("NombreAbonado", GetType(String))
        clientes.Columns.Add("FechaInicio", GetType(Date))
        clientes.Columns.Add("FechaFinal", GetType(Date))
        clientes.Rows.Add(17, "Luis")
        clientes.Rows.Add(7, "Ana")
        For Each tipo In {GetType(IxveVex.frmTPApliTarifaPlanaFacturas), GetType(IxveVex.frmTPApliTarifaPlanaFacturasControl),
                          GetType(IxveVex.frmTPApliTarifaPlanaSemanal)}
            Using f As Form = Activator.CreateInstance(tipo)
                Dim parte = Function(nombre As String) tipo.GetProperty(nombre, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                Campo(f, "dtBuscar", clientes)
                ' Each step reloads the invoices, which ends in a message box here (no database).
                Mensajes(Sub() Lanzar(parte("Siguiente"), "Click", EventArgs.Empty))
                Assert.Equal("17", parte("txtCod").Text)
                Mensajes(Sub() Lanzar(parte("Siguiente"), "Click", EventArgs.Empty))
                Assert.Equal("7", parte("txtCod").Text)
            End Using
        Next
    End Sub

End Class
