Imports System.Reflection

''' <summary>Events joined to their handlers, raised on the constructed forms as the controls raise them.</summary>
Public Class EventosTests

    ''' <summary>Raises a control's event through its protected On&lt;Event&gt; method, as a key or click does.</summary>
    Private Shared Sub Lanzar(control As Object, evento As String, args As EventArgs)
        ' GetMethod looks for a non-public instance On<Event> method whose single parameter
        ' matches the type of args, e.g. OnKeyPress(KeyPressEventArgs) or OnClick(EventArgs).
        ' Invoking it raises the event, so the handlers joined to it run. The same args object
        ' reaches those handlers, so a Handled flag they set can be read afterwards. If no such
        ' method exists, GetMethod returns Nothing and the Invoke call throws
        ' NullReferenceException.
        control.GetType().GetMethod("On" & evento, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {args.GetType()}, Nothing).Invoke(control, {args})
    End Sub

    <Fact>
    Public Sub GenerarD1_FechaDesdeSoloAdmiteCifrasYBarra()
        Using f As New IxveVex.frmGenerarD1
            ' Three keys are typed into the From date box: a letter, a digit and the slash used in
            ' dates.
            Dim letra As New KeyPressEventArgs("x"c), cifra As New KeyPressEventArgs("7"c), barra As New KeyPressEventArgs("/"c)
            Lanzar(f.TxtDesde, "KeyPress", letra)
            Lanzar(f.TxtDesde, "KeyPress", cifra)
            Lanzar(f.TxtDesde, "KeyPress", barra)
            ' Handled True means the handler swallowed the key, so the letter never reaches the
            ' box. The digit and the slash stay unhandled and are typed.
            Assert.True(letra.Handled)
            Assert.False(cifra.Handled)
            Assert.False(barra.Handled)
        End Using
    End Sub

    <Fact>
    Public Sub GenerarD1_ComprobarDejaElAñoYPeriodoQueGenerarD1Lee()
        ' The shared company code is saved here and put back in Finally, so other tests see the
        ' original value even if an assertion fails. The row added below also carries company 1.
        Dim empresa As String = IxveVex.Datos.CodigoEmpresa
        Try
            IxveVex.Datos.CodigoEmpresa = "1"
            Using f As New IxveVex.frmGenerarD1
                ' One monthly customer, as the search leaves it: monthly customers pass without reading ReciboGrafico.
                Dim dt As New DataTable
                ' These are the columns the check reads from a search result. The loop adds a
                ' state and date column pair for each of the suffixes 0, 2, 3 and 1.
                dt.Columns.Add("Empresa", GetType(Integer))
                dt.Columns.Add("Contrato", GetType(Integer))
                dt.Columns.Add("Meses", GetType(Integer))
                For Each n In {"0", "2", "3", "1"}
                    dt.Columns.Add("Estado" & n, GetType(String))
                    dt.Columns.Add("Fecha" & n, GetType(Date))
                Next
                dt.Columns.Add("Facturado", GetType(String))
                ' This fills Empresa 1, Contrato 7 and Meses 1. The state, date and Facturado
                ' columns stay DBNull, so the check starts from an unmarked row.
                dt.Rows.Add(1, 7, 1)
                ' dtDatos is private, so it is set by reflection to hold what a database search
                ' would otherwise have loaded.
                GetType(IxveVex.frmGenerarD1).GetField("dtDatos", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, dt)
                ' The year has only two digits, so the first click ends in the warning below and
                ' records no checked year.
                f.txtAñoComprobar.Text = "24"
                f.txtMesComprobar.Text = "3"
                Assert.Equal({"MSG Indique el año (4 cifras) y el periodo (1 a 6) a comprobar"}, Mensajes(Sub() Lanzar(f.btnOkComprobar, "Click", EventArgs.Empty)))
                ' After a refused check, the checked-year label stays empty.
                Assert.Equal("", f.lblAñoComprobado.Text)
                f.txtAñoComprobar.Text = "2024"
                ' With 2024, the same click shows no message at all.
                Assert.Empty(Mensajes(Sub() Lanzar(f.btnOkComprobar, "Click", EventArgs.Empty)))
                ' GenerarD1_Click reads them back this way.
                Assert.Equal("2024", f.lblAñoComprobado.Text.Substring(6))
                ' The period label has a 9-character prefix before the number, and Int32.Parse
                ' fails if anything else follows it. Changing either label's prefix length breaks
                ' this reading too.
                Assert.Equal(3, Int32.Parse(f.lblPeriodoComprobado.Text.Substring(9)))
                ' The check marks the monthly row as invoiced with the text 1, the value the
                ' painting test below expects to see in PaleGreen.
                Assert.Equal("1", dt.Rows(0)("Facturado"))
                ' The grid still shows exactly the one row of dtDatos.
                Assert.Equal(1, f.gridDatos.RowCount)
            End Using
        Finally
            IxveVex.Datos.CodigoEmpresa = empresa
        End Try
    End Sub

    <Fact>
    Public Sub GenerarD1_FilasPintadasSegunFacturado()
        Using f As New IxveVex.frmGenerarD1
            Dim dt As New DataTable
            dt.Columns.Add("Contrato", GetType(Integer))
            dt.Columns.Add("Facturado", GetType(String))
            ' These are the three states of Facturado: 1, 0, and Nothing, which the DataTable
            ' stores as DBNull.
            dt.Rows.Add(7, "1")
            dt.Rows.Add(8, "0")
            dt.Rows.Add(9, Nothing)
            ' The table is bound to gridDatos, but the pixels are read from the DataGridView found
            ' among that control's children.
            f.gridDatos.SetDataBinding(dt, "", True)
            ' Clearing the selection stops the selection highlight from covering the colour of a
            ' selected row.
            f.gridDatos.SelectedRows.Clear()
            Dim view As DataGridView = f.gridDatos.Controls.OfType(Of DataGridView)().Single()
            Using bmp As New Bitmap(view.Width, view.Height)
                ' The grid is rendered into a bitmap so cell colours can be read back as pixels
                ' without showing the form.
                view.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
                Dim fondo = Function(row As Integer)
                                ' This takes the display rectangle of column 1, which is
                                ' Facturado, in the given row.
                                Dim r As Rectangle = view.GetCellDisplayRectangle(1, row, False)
                                ' The sample point sits 3 pixels inside the cell's right border,
                                ' halfway down, which keeps it off the grid lines. ToArgb makes it
                                ' comparable with the expected colours.
                                Return bmp.GetPixel(r.Right - 3, r.Top + r.Height \ 2).ToArgb()
                            End Function
                ' Row 0 (Facturado 1) must be PaleGreen and row 1 (Facturado 0) must be RGB 255,
                ' 221, 221. The DBNull row 2 must be neither colour.
                Assert.Equal(Color.PaleGreen.ToArgb(), fondo(0))
                Assert.Equal(Color.FromArgb(255, 221, 221).ToArgb(), fondo(1))
                Assert.NotEqual(Color.PaleGreen.ToArgb(), fondo(2))
                Assert.NotEqual(Color.FromArgb(255, 221, 221).ToArgb(), fondo(2))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Grafica_AcercarYVerCompletoCambianLaEscala()
        Using f As New IxveVex.frmGrafica
            ' The zoom buttons are checked with the general tab selected, whose chart is
            ' graficoAct.
            f.tabControl.SelectedTab = f.tabGeneral
            Dim barra = f.graficoAct.ChartArea.AxisX.ScrollBar
            ' One press of Acercar takes the X scroll bar's scale from 1 down to 0.5 and enables
            ' VerCompleto.
            Lanzar(f.btnAcercar, "Click", EventArgs.Empty)
            Assert.Equal(0.5, barra.Scale)
            Assert.True(f.btnVerCompleto.Enabled)
            ' VerCompleto puts the scale back to 1 and disables itself.
            Lanzar(f.btnVerCompleto, "Click", EventArgs.Empty)
            Assert.Equal(1.0, barra.Scale)
            Assert.False(f.btnVerCompleto.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ControlFactuWeb_EnviarSinFilasPideSeleccionarlas()
        ' Without a database the form's set-up already shows its error, so it is built among message boxes too.
        Dim f As IxveVex.frmControlFactuWeb = Nothing
        Mensajes(Sub() f = New IxveVex.frmControlFactuWeb)
        Using f
            ' With no rows selected, the request to select one is the only message, so sending
            ' stops before anything else is tried.
            Assert.Equal({"MSG Debe seleccionar algún Registro"}, Mensajes(Sub() Lanzar(f.Enviar, "Click", EventArgs.Empty)))
        End Using
    End Sub

    <Fact>
    Public Sub ConsulFacturasIE_LaCajaDeComunidadBuscaComodinesComoTextoYSinComunidadesNoFalla()
        Using f As New IxveVex.frmConsulFacturasIE
            Dim comunidades As New DataTable
            comunidades.Columns.Add("Codigo", GetType(Integer))
            comunidades.Columns.Add("Descripcion", GetType(String))
            ' dtBuscar is the community list the name box searches. It is given its columns but no
            ' rows.
            GetType(IxveVex.frmConsulFacturasIE).GetField("dtBuscar", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, comunidades)
            ' A company with no communities, as the form's Load allows: a typed letter goes through.
            Dim letra As New KeyPressEventArgs("a"c)
            Lanzar(f.TxtCom, "KeyPress", letra)
            ' Handled stays False, so the letter is typed even though the list is empty.
            Assert.False(letra.Handled)
            ' An asterisk inside the typed text is looked for as an asterisk: two names hold "A*B",
            ' so the text is kept for picking from the list, and the next key filters the same way.
            comunidades.Rows.Add(1, "Comunidad A*B")
            comunidades.Rows.Add(2, "Otra A*B")
            ' This name has no asterisk, but it would match A*B if the asterisk were a wildcard,
            ' which would give three matches instead of two.
            comunidades.Rows.Add(3, "Comunidad AB")
            ' Setting Text runs the box's text handler, and no message box may come out of it.
            Assert.Empty(Mensajes(Sub() f.TxtCom.Text = "A*B"))
            Assert.Equal("A*B", f.TxtCom.Text)
            ' This key passes only if the KeyDown handler filters the list without throwing.
            Lanzar(f.TxtCom, "KeyDown", New KeyEventArgs(Keys.B))
        End Using
    End Sub

    <Fact>
    Public Sub DiscosNorma34_UnaRemesaTecleadaConLetrasSeTrataComoDesconocida()
        Dim remesas As New DataTable
        remesas.Columns.Add("CODIGO_REMESA", GetType(Integer))
        ' The only known remesa is 57, so 57a would match it only if its digits were read and the
        ' letter dropped.
        remesas.Rows.Add(57)
        ' ChrW(13) is Enter, the key that makes the box look up the typed remesa.
        Dim enter As New KeyPressEventArgs(ChrW(13))
        Using f As New IxveVex.frmDiscoBanco34
            ' dtRemesas is replaced by the one-row table so the lookup runs without a database.
            Campo(f, "dtRemesas", remesas)
            f.txtRemesa.Text = "57a"
            Lanzar(f.txtRemesa, "KeyPress", enter)
            ' An unknown remesa empties the box, and 57a must be treated that way instead of being
            ' matched to 57.
            Assert.Equal("", f.txtRemesa.Text)
        End Using
        ' frmDiscoDevoluciones34 must do the same with the same table and the same input.
        Using f As New IxveVex.frmDiscoDevoluciones34
            Campo(f, "dtRemesas", remesas)
            f.txtRemesa.Text = "57a"
            Lanzar(f.txtRemesa, "KeyPress", enter)
            Assert.Equal("", f.txtRemesa.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Generar42015_ContinuarZonaCalidadConFormulario20LoGenera()
        Using f As New IxveVex.frmGenerar42015
            ' Formulario 20 is ticked so that the Continue button starts its worker, bgf20.
            f.chkF20.Checked = True
            ' Without a database Formulario 20 ends in message boxes: they show that its worker ran.
            Dim textos = Mensajes(Sub()
                                      ' The click only starts the worker and returns; the loop
                                      ' below waits for it.
                                      Lanzar(f.btnContinuarZonaCalidad, "Click", EventArgs.Empty)
                                      Dim limite = Date.Now.AddSeconds(60)
                                      ' DoEvents pumps this thread's messages so the worker's
                                      ' completion, and the message boxes raised on this thread,
                                      ' can run. The 60-second limit stops a stuck worker from
                                      ' hanging the run, and the IsBusy assertion then fails.
                                      Do While f.bgf20.IsBusy AndAlso Date.Now < limite
                                          Application.DoEvents()
                                          Threading.Thread.Sleep(50)
                                      Loop
                                  End Sub)
            Assert.NotEmpty(textos)
            Assert.False(f.bgf20.IsBusy)
        End Using
    End Sub

    <Fact>
    Public Sub GenerarD1_NavegarConRutasOCentrosSinFilasNoFalla()
        Using f As New IxveVex.frmGenerarD1
            ' navegarPor is private and selects which list the navigation buttons walk through.
            Dim navegarPor = GetType(IxveVex.frmGenerarD1).GetField("navegarPor", BindingFlags.NonPublic Or BindingFlags.Instance)
            ' 1 walks the reading routes and 2 the transformer centres; neither list has rows here.
            For Each modo In {1, 2}
                navegarPor.SetValue(f, modo)
                ' Siguiente and Ultimo must not throw on an empty list, and they must leave both
                ' code boxes empty.
                Lanzar(f.Siguiente, "Click", EventArgs.Empty)
                Lanzar(f.Ultimo, "Click", EventArgs.Empty)
            Next
            Assert.Equal("", f.txtCodRL.Text)
            Assert.Equal("", f.txtCodCT.Text)
        End Using
    End Sub

    <Fact>
    Public Sub GenerarD1_CajasDeClientePuntoYHastaComoLasDeDesde()
        Using f As New IxveVex.frmGenerarD1
            ' A period typed into an empty code box is refused and does not clear the partner name.
            f.txtNomCli1.Text = "Pérez"
            Dim punto As New KeyPressEventArgs("."c)
            Lanzar(f.txtCodCli1, "KeyPress", punto)
            ' The period is swallowed, so the code box stays empty and the name stays in place.
            Assert.True(punto.Handled)
            Assert.Equal("Pérez", f.txtNomCli1.Text)
            ' The To code box takes digits only and, when emptied, clears its name as the From box does.
            Dim letra As New KeyPressEventArgs("a"c)
            Lanzar(f.txtCodCli2, "KeyPress", letra)
            Assert.True(letra.Handled)
            f.txtNomCli2.Text = "Pérez"
            ' A code is set and then removed, and the name must be cleared once the box is empty
            ' again.
            f.txtCodCli2.Text = "5"
            f.txtCodCli2.Text = ""
            Assert.Equal("", f.txtNomCli2.Text)
        End Using
    End Sub

    <Fact>
    Public Sub GenerarD1_BusquedaSinFilasYFiltroDeClientesErroneo()
        Using f As New IxveVex.frmGenerarD1
            Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
            ' A search that finds nothing after one that found three shows 0.
            f.lblNumReg.Text = "3 Registros"
            ' An empty table with no columns stands for a search that found nothing.
            Campo(f, "dtDatos", New DataTable)
            ' FiltrarGrid is private, so it is called by reflection.
            GetType(IxveVex.frmGenerarD1).GetMethod("FiltrarGrid", flags).Invoke(f, Nothing)
            Assert.Equal("0 Registros", f.lblNumReg.Text)
            ' A customer filter that cannot be applied does not open the customer list.
            Dim clientes As New DataTable
            ' These integer columns are the ones the customer filter works on. The typed code 12a
            ' cannot be compared with CODABONADO.
            For Each columna In {"CODABONADO", "RUTA", "CENTROTRANSFORMACION", "POTENCIA"}
                clientes.Columns.Add(columna, GetType(Integer))
            Next
            Campo(f, "dvClientes", New DataView(clientes))
            f.txtCodCli1.Text = "12a"
            ' The click produces exactly one message box and leaves the customer grid without a
            ' data source.
            Assert.Single(Mensajes(Sub() Lanzar(f.btnCodCliDesde, "Click", EventArgs.Empty)))
            Assert.Null(f.GridClientes.DataSource)
        End Using
    End Sub

    <Fact>
    Public Sub GenerarD1_PotenciaConComaDecimalFiltraSusKW()
        Dim cultura = Threading.Thread.CurrentThread.CurrentCulture
        Try
            ' es-ES makes the comma the decimal separator, so 1,5 means 1.5 kW.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-ES")
            Using f As New IxveVex.frmGenerarD1
                f.rbTipo.Checked = False
                f.rbPot.Checked = True
                f.txtPotDesde.Text = "1,5"
                f.txtPotHasta.Text = "10"
                ' Without a database the search itself ends in its error box, after the power filter is built.
                Assert.DoesNotContain(Mensajes(Sub() Lanzar(f.Visualizar, "Click", EventArgs.Empty)), Function(t) t.Contains("potencia"))
                ' The private SQL fragment uses a dot whatever the culture: 1,5 becomes 1.5 and 10
                ' stays 10.
                Assert.Equal(" AND A.PCKW_AB >= 1.5 AND A.PCKW_AB <= 10", GetType(IxveVex.frmGenerarD1).GetField("filtropotencia", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                ' The customer list takes the same kW.
                Dim clientes As New DataTable
                clientes.Columns.Add("CODABONADO", GetType(Integer))
                clientes.Columns.Add("POTENCIA", GetType(Decimal))
                ' These customers have 1.2 and 3.45 kW, and only the second falls within 1.5 to
                ' 10.
                clientes.Rows.Add(1, 1.2D)
                clientes.Rows.Add(2, 3.45D)
                Dim vista As New DataView(clientes)
                Campo(f, "dvClientes", vista)
                ' FiltrarClientes applies the same bounds to dvClientes and shows no message.
                Assert.Empty(Mensajes(Sub() GetType(IxveVex.frmGenerarD1).GetMethod("FiltrarClientes", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing)))
                Assert.Equal(2, vista(0)("CODABONADO"))
                ' Customer 2 is the only row left, so the comma bound was read as 1.5. Read as 15
                ' it would leave no row, and ignored it would leave both.
                Assert.Equal(1, vista.Count)
            End Using
        Finally
            ' The thread's culture is restored in Finally so later tests on this thread keep
            ' theirs.
            Threading.Thread.CurrentThread.CurrentCulture = cultura
        End Try
    End Sub

    <Fact>
    Public Sub GenerarD1_VolverAElegirElExcelNoRepiteSusHojas()
        ' A new file name in the temp folder each run keeps runs from reusing or clashing over the
        ' same workbook.
        Dim ruta = IO.Path.Combine(IO.Path.GetTempPath(), "D1_hojas_" & Guid.NewGuid().ToString("N") & ".xlsx")
        Try
            Using libro As New ClosedXML.Excel.XLWorkbook
                libro.Worksheets.Add("Altas")
                libro.Worksheets.Add("Bajas")
                ' A real workbook with two sheets is written with ClosedXML for the form to list.
                libro.SaveAs(ruta)
            End Using
            Using f As New IxveVex.frmGenerarD1
                f.txtRutaExcel.Text = ruta
                ' Leaving the path box twice reads the sheets twice, yet the combo must end with
                ' each sheet once, in workbook order.
                Lanzar(f.txtRutaExcel, "Leave", EventArgs.Empty)
                Lanzar(f.txtRutaExcel, "Leave", EventArgs.Empty)
                Assert.Equal({"Altas", "Bajas"}, f.cbHoja.Items.Cast(Of String)())
            End Using
        Finally
            ' The workbook is deleted even when an assertion fails.
            IO.File.Delete(ruta)
        End Try
    End Sub

    <Fact>
    Public Sub ControlFactu_LasCajasDeClienteDejanBorrarConRetroceso()
        Dim tn As IxveVex.frmControlFactuTelsaNor = Nothing, tm As IxveVex.frmControlFactuTelsaNorMulti = Nothing
        Dim tv As IxveVex.frmControlFactuTelsaNorVarios = Nothing, w As IxveVex.frmControlFactuWeb = Nothing
        Dim wv As IxveVex.frmControlFactuWebVarios = Nothing
        ' All five control screens are built among message boxes, because their set-up shows its
        ' database error here.
        Mensajes(Sub()
                     tn = New IxveVex.frmControlFactuTelsaNor : tm = New IxveVex.frmControlFactuTelsaNorMulti
                     tv = New IxveVex.frmControlFactuTelsaNorVarios : w = New IxveVex.frmControlFactuWeb
                     wv = New IxveVex.frmControlFactuWebVarios
                 End Sub)
        Try
            For Each caja In {tn.txtDesdeCliente, tn.txtHastaCliente, tm.txtDesdeCliente, tm.txtHastaCliente,
                              tv.txtDesdeCliente, tv.txtHastaCliente, w.txtDesdeCliente, w.txtHastaCliente,
                              wv.txtDesdeCliente, wv.txtHastaCliente}
                ' ChrW(8) is Backspace, and it must pass so a user can delete digits. The letter
                ' must be refused and the digit typed.
                Dim retroceso As New KeyPressEventArgs(ChrW(8)), letra As New KeyPressEventArgs("x"c), cifra As New KeyPressEventArgs("7"c)
                Lanzar(caja, "KeyPress", retroceso)
                Lanzar(caja, "KeyPress", letra)
                Lanzar(caja, "KeyPress", cifra)
                ' The failure message names the form and the box, because ten boxes share this
                ' loop.
                Assert.False(retroceso.Handled, caja.FindForm().Name & "." & caja.Name)
                Assert.True(letra.Handled)
                Assert.False(cifra.Handled)
            Next
        Finally
            ' All five forms are disposed whatever the assertions did.
            For Each f As Form In {tn, tm, tv, w, wv}
                f.Dispose()
            Next
        End Try
    End Sub

    ''' <summary>
    ''' The individual account of type A is on screen; choosing type B fails to load (no database here),
    ''' and OK then must neither retag type A's row as B nor hide the panel as if it had been saved.
    ''' </summary>
    Private Shared Sub GuardarIndivTrasCargaFallida(f As Form, panel As Panel, tipo As ComboBox, ok As Button)
        Dim cuenta As New DataTable
        ' These are the twelve columns of an individual mail account, all as text. The row fills
        ' only Empresa 1 and Tipo A and leaves the rest DBNull.
        For Each columna In {"Empresa", "Tipo", "NombreMostrar", "DireccionEmail", "Usuario", "Password", "SMTP", "Puerto", "SSL", "Asunto", "CCO", "Firma"}
            cuenta.Columns.Add(columna)
        Next
        cuenta.Rows.Add("1", "A")
        ' dtDatosEmailIndiv is the private table the panel writes into, looked up on the form's
        ' own type.
        Dim campo = f.GetType().GetField("dtDatosEmailIndiv", BindingFlags.NonPublic Or BindingFlags.Instance)
        Using f
            ' Show runs the form's Load, which reports its database error here. The table is set
            ' after Show, so it is the one the panel works on.
            Mensajes(Sub() f.Show())
            campo.SetValue(f, cuenta)
            panel.Visible = True
            ' Index 1 selects the second type. Its load fails without a database, which leaves
            ' type A's data on the panel.
            Mensajes(Sub() tipo.SelectedIndex = 1)
            ' OK must show at least one message instead of saving silently.
            Assert.NotEmpty(Mensajes(Sub() Lanzar(ok, "Click", EventArgs.Empty)))
            ' Type A's row keeps Tipo A, and the panel must also stay visible, since nothing was
            ' saved.
            Assert.Equal("A", cuenta.Rows(0)("Tipo"))
            Assert.True(panel.Visible, f.Name)
        End Using
    End Sub

    <Fact>
    Public Sub ControlFactu_CuentaIndividualQueNoCargaNoSeGuardaConOtroTipoNiCierraElPanel()
        Dim w As IxveVex.frmControlFactuWeb = Nothing, wv As IxveVex.frmControlFactuWebVarios = Nothing
        Dim tm As IxveVex.frmControlFactuTelsaNorMulti = Nothing, tv As IxveVex.frmControlFactuTelsaNorVarios = Nothing
        Mensajes(Sub()
                     w = New IxveVex.frmControlFactuWeb : wv = New IxveVex.frmControlFactuWebVarios
                     tm = New IxveVex.frmControlFactuTelsaNorMulti : tv = New IxveVex.frmControlFactuTelsaNorVarios
                 End Sub)
        ' These four screens share the panel, type box and OK button the helper needs, and each
        ' call disposes its form when done.
        GuardarIndivTrasCargaFallida(w, w.PanelCuentaCorreoIndiv, w.cbTipo, w.btnOKMailIndiv)
        GuardarIndivTrasCargaFallida(wv, wv.PanelCuentaCorreoIndiv, wv.cbTipo, wv.btnOKMailIndiv)
        GuardarIndivTrasCargaFallida(tm, tm.PanelCuentaCorreoIndiv, tm.cbTipo, tm.btnOKMailIndiv)
        GuardarIndivTrasCargaFallida(tv, tv.PanelCuentaCorreoIndiv, tv.cbTipo, tv.btnOKMailIndiv)
    End Sub

    <Fact>
    Public Sub Grafica_FiltroDePotenciaConComaYEnterAntesDeCargarLosClientes()
        Using f As New IxveVex.frmGrafica
            ' Enter in the name field before the customer list exists: nothing to search, and no error.
            Assert.Empty(Mensajes(Sub() Lanzar(f.txtNombre, "KeyPress", New KeyPressEventArgs(ChrW(13)))))
            Dim clientes As New DataTable
            clientes.Columns.Add("Empresa", GetType(Integer))
            clientes.Columns.Add("Potencia", GetType(Double))
            clientes.Columns.Add("Tarifa", GetType(String))
            clientes.Columns.Add("condabo", GetType(String))
            ' The powers are 1.2, 2.0 and 3.3 kW, so with a lower bound of 1.5 the last two
            ' remain.
            clientes.Rows.Add(1, 1.2, "2.0TD", "Alta")
            clientes.Rows.Add(1, 2.0, "2.0TD", "Alta")
            clientes.Rows.Add(1, 3.3, "2.0TD", "Alta")
            Campo(f, "dvDatos", New DataView(clientes))
            ' Choosing the power option makes Enter in the bound boxes filter by power.
            f.rbPot.Checked = True
            ' A power bound typed with the decimal comma, as the field allows.
            f.txtPotDesde.Text = "1,5"
            ' The thread's culture is not set here, so the comma must be accepted as it stands.
            ' Read as 15 no row would pass, and ignored all three would.
            Assert.Empty(Mensajes(Sub() Lanzar(f.txtPotDesde, "KeyPress", New KeyPressEventArgs(ChrW(13)))))
            Assert.Equal("2 Registros", f.lblTotalRegistros.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Grafica_ExportarDevuelveLaCulturaDelHilo()
        Dim cultura = Threading.Thread.CurrentThread.CurrentCulture
        Try
            ' en-US is set first, so any culture the export left behind would differ from it.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
            Using f As New IxveVex.frmGrafica
                ' A chart table with no readings: the stand-in's sheets can't be renamed, as writing one would.
                Dim ds As New DataSet
                Dim tabla As DataTable = ds.Tables.Add("General")
                tabla.Columns.Add("fechamed", GetType(String))
                tabla.Columns.Add("activaeinc", GetType(Double))
                ' exportaExcel is private and takes the chart data set, whose General table has
                ' its columns but no rows.
                GetType(IxveVex.frmGrafica).GetMethod("exportaExcel", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {ds})
                ' The thread must be back on en-US after the export, even though writing this
                ' workbook could not finish.
                Assert.Equal("en-US", Threading.Thread.CurrentThread.CurrentCulture.Name)
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = cultura
        End Try
    End Sub

    ''' <summary>A settlement consult screen with its customer list as Load leaves it: codes 17 and 7.</summary>
    Private Shared Function ConsultaLiquidaciones(tipo As Type) As Form
        Dim clientes As New DataTable
        clientes.Columns.Add("CodAbonado", GetType(Integer))
        clientes.Columns.Add("NombreAbonado", GetType(String))
        ' Code 17 comes before 7, so the first row is not the lowest code, and the navigation test
        ' below relies on that.
        clientes.Rows.Add(17, "Luis")
        clientes.Rows.Add(7, "Ana")
        ' Activator returns an Object that is narrowed to Form without a cast, which needs Option
        ' Strict Off.
        Dim f As Form = Activator.CreateInstance(tipo)
        Campo(f, "dtBuscar", clientes)
        Return f
    End Function

    Private Shared Function Parte(f As Form, nombre As String) As Object
        ' Controls are read by name through non-public instance properties, so one helper serves
        ' both consult forms. The result is then used late bound.
        Return f.GetType().GetProperty(nombre, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    <Fact>
    Public Sub TPConsulLiquidaciones_SiguienteSinClienteEmpiezaPorElPrimero()
        For Each tipo In {GetType(IxveVex.frmTPConsulFacturaBaseILiqui), GetType(IxveVex.frmTPConsulReciboLiqui)}
            Using f = ConsultaLiquidaciones(tipo)
                ' Each step reloads the list, which ends in a message box here (no database).
                Mensajes(Sub() Lanzar(Parte(f, "Siguiente"), "Click", EventArgs.Empty))
                ' With no customer chosen, Siguiente starts at the first row, 17, and the next
                ' press moves to 7, so it follows row order and not code order.
                Assert.Equal("17", Parte(f, "txtCod").Text)
                Mensajes(Sub() Lanzar(Parte(f, "Siguiente"), "Click", EventArgs.Empty))
                Assert.Equal("7", Parte(f, "txtCod").Text)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub TPConsulLiquidaciones_UnaTeclaConLetrasEnElCodigoNoFalla()
        For Each tipo In {GetType(IxveVex.frmTPConsulFacturaBaseILiqui), GetType(IxveVex.frmTPConsulReciboLiqui)}
            Using f = ConsultaLiquidaciones(tipo)
                ' A code that is not a number drops the customer and reloads (a message box here).
                Mensajes(Sub() Parte(f, "txtCod").Text = "12a")
                ' A key pressed while the box holds 12a must raise neither a message box nor an
                ' error.
                Assert.Empty(Mensajes(Sub() Lanzar(Parte(f, "txtCod"), "KeyDown", New KeyEventArgs(Keys.B))))
            End Using
        Next
    End Sub

End Class
