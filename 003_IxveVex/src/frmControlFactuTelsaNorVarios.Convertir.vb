' Lists invoice PDF control records for the current company and turns the selected invoices into
' PDF files. MostrarDatos builds a filter and sort from the form's text boxes and option buttons,
' runs one joined query and binds the result table dtdatos to gridDatos. The navigation buttons
' move the shared FilaSeleccionada index and mirror it into the grid's selection and bookmark.
' Convertir copies the selected invoice headers into a per-user temporary table, then for each
' selection rebuilds the impfacturas view, fills a report template, exports a PDF and records the
' outcome back in FacturasPDFClientesVarios. Errors during that run are collected into a log
' through ErrorActual, ClienteActual and FactuActual.
Imports System.Data
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.IO
Imports System.IO.Directory
Imports ClosedXML


Partial Public Class frmControlFactuTelsaNorVarios
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds dtdatos from scratch, so every option change, and the end of a conversion run,
    ''' shows current data. A non-numeric client code or an unparsable date raises an error, which
    ''' shows a message and leaves the grid as it was.
    ''' </summary>
    Private Sub MostrarDatos()
        On Error GoTo DatosError
        Dim Filtro As String = ""

        ' The company is the only bound parameter; client codes are parsed to Integer before being
        ' concatenated. For example, "100" in txtDesdeCliente appends " and
        ' TablaClientes.[cli-cli] >= 100 ".
        Filtro = "TablaClientes.[cli-emp]=@empresa "

        If txtDesdeCliente.Text <> "" Then
            Filtro = Filtro & " and TablaClientes.[cli-cli] >= " & Integer.Parse(txtDesdeCliente.Text) & " "
        End If

        If txtHastaCliente.Text <> "" Then
            Filtro = Filtro & " and TablaClientes.[cli-cli] <= " & Integer.Parse(txtHastaCliente.Text) & " "
        End If


        If txtFechaDesde.Text <> "" Then
            Filtro = Filtro & " and FechaFactura >= '" & Format(DateTime.Parse(txtFechaDesde.Text), "dd/MM/yyyy") & "' "
        End If

        If txtFechaHasta.Text <> "" Then
            Filtro = Filtro & " and FechaFactura <= '" & Format(DateTime.Parse(txtFechaHasta.Text), "dd/MM/yyyy") & "' "
        End If

        ' "All" adds no condition. "Pending" means no FechaEnviado yet, and "sent" means one
        ' exists. Enviar and Convertir are enabled only in the pending branch; the other branches
        ' leave them as they were.
        If filtroTodas.Checked Then

        Else
            If filtroPendientes.Checked Then
                Enviar.Enabled = True
                Convertir.Enabled = True
                Filtro = Filtro & " and FacturasPDFClientesVarios.FechaEnviado is null"
            Else
                Filtro = Filtro & " and not FacturasPDFClientesVarios.FechaEnviado is null"
            End If

        End If

        ' The ORDER BY is appended to Filtro, which the query places last after WHERE, so it must
        ' stay the final clause. Every ordering groups rows by the client's VariosTipoReport
        ' first.
        If ordenFechaFactura.Checked Then
            Filtro = Filtro & " order by TablaClientes.VariosTipoReport, FacturasPDFClientesVarios.FechaFactura,FacturasPDFClientesVarios.Cliente"
        Else
            If ordenFactura.Checked Then
                Filtro = Filtro & " order by TablaClientes.VariosTipoReport, FacturasPDFClientesVarios.Factura"
            Else
                Filtro = Filtro & " order by TablaClientes.VariosTipoReport, FacturasPDFClientesVarios.Cliente"
            End If
        End If


        Dim dacabeceraagua As New SqlClient.SqlCommand
        ' Boton is 1 when a PDF name is stored and 0 when it is null or empty. Mail takes
        ' EmailEnvio, else [cli-email], else emailfactu. For example, an empty EmailEnvio with a
        ' filled [cli-email] yields [cli-email]. Left joins keep invoices whose client or user
        ' rows are missing.
        dacabeceraagua = New SqlClient.SqlCommand("Select FacturasPDFClientesVarios.*,(case isnull(FacturasPDFClientesVarios.nombrepdf,'') when '' then 0 else 1 end) as Boton, TablaClientes.[cli-raz] as NombreTitular, UsuarioG.nomusuario as nomgen, UsuarioE.nomusuario as nomenv, " & _
                                                  " ISNULL(DOSREPORTB,0) as DosReportB, " & _
                                                  " ISNULL(TRESREPORTC,0) as TresReportC, " & _
                                                  "(case isnull(tablaclientes.EmailEnvio,'') when '' then (case isnull(tablaclientes.[cli-email],'') when '' then	tablaclientes.emailfactu else tablaclientes.[cli-email] end) " & _
                                                  "else tablaclientes.EmailEnvio end ) as Mail," & _
                                                  "TablaClientes.VariosTipoReport " & _
                                                  "from ((FacturasPDFClientesVarios " & _
                                                  " left join TablaClientes on FacturasPDFClientesVarios.empresa=TablaClientes.[cli-emp] and FacturasPDFClientesVarios.Cliente=TablaClientes.[cli-cli])" & _
                                                  " left join Abonados on FacturasPDFClientesVarios.empresa=Abonados.empresa and FacturasPDFClientesVarios.Cliente=Abonados.CodAbonado left join Usuarios as UsuarioG on FacturasPDFClientesVarios.empresa=UsuarioG.empresa and FacturasPDFClientesVarios.GestorGenerado=UsuarioG.CodUsuario) left join Usuarios as UsuarioE on FacturasPDFClientesVarios.empresa=UsuarioE.Empresa and FacturasPDFClientesVarios.GestorEnviado=UsuarioE.CodUsuario where " & Filtro & " ", Datos.db)
        dacabeceraagua.Parameters.AddWithValue("@empresa", CInt(Datos.CodigoEmpresa))
        dadatos = New SqlDataAdapter(dacabeceraagua)
        dtdatos = New DataTable
        ' dadatos and dtdatos are shared with the navigation handlers and Convertir, which index
        ' dtdatos rows by the grid's selected row numbers.
        dadatos.Fill(dtdatos)
        gridDatos.SetDataBinding(dtdatos, "", True)
        Exit Sub
DatosError:
        MessageBox.Show(Err.Description, "Welnerio")
        Exit Sub
    End Sub
    Private Sub Siguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Siguiente.Click
        On Error GoTo DatosError

        ' An empty table has no row to select, so the handler returns before touching
        ' FilaSeleccionada.
        If dtdatos.Rows.Count = 0 Then
            Exit Sub
        End If

        ' At the last index it stops with a message instead of wrapping to the first row.
        If FilaSeleccionada = dtdatos.Rows.Count - 1 Then
            MsgBox("No hay mas registros")
            Exit Sub
        Else
            FilaSeleccionada = FilaSeleccionada + 1
            ' The selection is cleared first so only the new row stays selected. Setting Bookmark
            ' moves the grid's current row to the same index.
            gridDatos.SelectedRows.Clear()
            gridDatos.SelectedRows.Add(FilaSeleccionada)
            gridDatos.Bookmark = FilaSeleccionada
        End If


        Exit Sub
DatosError:
        MessageBox.Show(Err.Description, "Welnerio")
        ' Resume Next continues after the failing statement, so the remaining steps still run
        ' after the message.
        Resume Next
    End Sub
    Private Sub Anterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Anterior.Click
        On Error GoTo DatosError

        If dtdatos.Rows.Count = 0 Then
            Exit Sub
        End If

        ' Mirrors Siguiente: at index 0 it reports that no earlier row exists.
        If FilaSeleccionada = 0 Then
            MsgBox("No hay mas registros")
            Exit Sub
        Else
            FilaSeleccionada = FilaSeleccionada - 1
            gridDatos.SelectedRows.Clear()
            gridDatos.SelectedRows.Add(FilaSeleccionada)
            gridDatos.Bookmark = FilaSeleccionada
        End If

        Exit Sub
DatosError:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub
    Private Sub Primero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Primero.Click
        On Error GoTo DatosError

        If dtdatos.Rows.Count = 0 Then
            Exit Sub
        End If

        ' Jumps to index 0 and selects it without a boundary message.
        FilaSeleccionada = 0
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(FilaSeleccionada)
        gridDatos.Bookmark = FilaSeleccionada

        Exit Sub
DatosError:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub
    Private Sub Ultimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ultimo.Click
        On Error GoTo DatosError

        If dtdatos.Rows.Count = 0 Then
            Exit Sub
        End If

        ' For a table with 12 rows this selects index 11.
        FilaSeleccionada = dtdatos.Rows.Count - 1
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(FilaSeleccionada)
        gridDatos.Bookmark = FilaSeleccionada

        Exit Sub
DatosError:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub
    Private Sub Salir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Salir.Click
        On Error GoTo DatosError

        Me.Close()

        Exit Sub
DatosError:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub
    ''' <summary>
    ''' Grid columns at indexes 5, 6 and 7 are displayed as dd/MM/yyyy. Empty values are left blank,
    ''' and a value that fails DateTime.Parse triggers the handler's message.
    ''' </summary>
    Private Sub gridDatos_FormatText(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles gridDatos.FormatText
        On Error GoTo DatosError
        If e.ColIndex = 5 Or e.ColIndex = 6 Or e.ColIndex = 7 Then
            If e.Value <> "" Then
                e.Value = Format(DateTime.Parse(e.Value), "dd/MM/yyyy")
            End If
        End If
        Exit Sub
DatosError:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub
    ''' <summary>
    ''' Every statement that fails jumps to DatosError, which records the failure and resumes at the
    ''' next statement. As a result, one failing invoice is logged and the loop carries on with the
    ''' rest.
    ''' </summary>
    Private Sub Convertir_Click(sender As System.Object, e As System.EventArgs) Handles Convertir.Click
        On Error GoTo DatosError
        Dim ReportPath As String


        If gridDatos.SelectedRows.Count = 0 Then
            MessageBox.Show("No tiene seleccionada ninguna Factura", "Welnerio")
            Exit Sub
        End If

        Dim strError As String = ""
        Dim ErrorA3 As Boolean = False

        If MessageBox.Show("¿Desea generar los PDF de las Facturas Seleccionadas?", "Welnerio", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then

            Dim Tipo As String = "Y"
            Dim tablaControl As String
            Dim reporteFactura As String
            reporteFactura = "formula33Alb"

            pbr.Value = 0
            ' The progress bar counts selected invoices and advances once per invoice in the loop.
            pbr.Maximum = gridDatos.SelectedRows.Count

            PanelInformacion.Visible = True
            PanelInformacion.BringToFront()
            PanelInformacion.Refresh()

            Dim comando As New SqlClient.SqlCommand
            comando.Connection = Datos.db
            Dim ReportActualFac As String = ""
            Dim myReportActualFac As ReportDocument = Nothing
            ' Appending company and user codes gives each user a separate work table. It is
            ' dropped first because SELECT INTO cannot create a table that already exists.
            Dim tablaTemporal As String = "TmpControlFactuWebVarios" & Datos.CodigoEmpresa.Trim & Datos.CodigoUsuario.Trim
            Datos.BorrarTabla(tablaTemporal)
            Dim where As String = ""


            ' Builds an OR list of invoice/client pairs. With selections (10, 5) and (11, 7) it
            ' becomes " and ((Facturas_Cabecera.fac_numero=10 and Facturas_Cabecera.fac_cliente=5)
            ' or (Facturas_Cabecera.fac_numero=11 and Facturas_Cabecera.fac_cliente=7))". The
            ' opening parenthesis comes from the first pair and is closed after the loop.
            For w = 0 To gridDatos.SelectedRows.Count - 1
                If w = 0 Then
                    where = " and ((Facturas_Cabecera.fac_numero=" & dtdatos.Rows(gridDatos.SelectedRows(w)).Item("Factura") & " and Facturas_Cabecera.fac_cliente=" & dtdatos.Rows(gridDatos.SelectedRows(w)).Item("Cliente") & ")"
                Else
                    where = where & " or (Facturas_Cabecera.fac_numero=" & dtdatos.Rows(gridDatos.SelectedRows(w)).Item("Factura") & " and Facturas_Cabecera.fac_cliente=" & dtdatos.Rows(gridDatos.SelectedRows(w)).Item("Cliente") & ")"
                End If

            Next

            where = where & ")"

            tablaControl = "select Facturas_Cabecera.*,Administradores.[Ad-Nombre],[domenv-nom],[domenv-dir],[domenv-pob] into " & tablaTemporal & "  " & _
                "From (facturas_cabecera Left Join Administradores On (Facturas_Cabecera.[FAC_EMPRESA]=Administradores.[Ad-Empresa]) And (Facturas_Cabecera.[FAC_ADMINISTRADOR]=Administradores.[Ad-Codigo]))  " & _
                "left join Tabladomenv on Facturas_Cabecera.fac_empresa=Tabladomenv.[domenv-emp] and Facturas_Cabecera.fac_cliente=Tabladomenv.[domenv-cli] and Facturas_CAbecera.[Fac_numdir]=Tabladomenv.[domenv-ord] "
            tablaControl = tablaControl & " WHERE Facturas_Cabecera.fac_empresa= @empresa " & where & " "
            comando.CommandText = tablaControl
            comando.Parameters.AddWithValue("@empresa", CInt(Datos.CodigoEmpresa))
            If Datos.db.State <> ConnectionState.Open Then
                Datos.db.Open()
            End If
            ' A CommandTimeout of 0 lets the copy run without a time limit.
            comando.CommandTimeout = 0
            comando.ExecuteNonQuery()
            ' comando is reused below for CREATE VIEW statements, which carry no parameters, so
            ' the @empresa parameter is removed here.
            comando.Parameters.Clear()

            Dim daempresa As SqlClient.SqlCommand
            ' Company data and invoice texts are read once, outside the loop, and passed to every
            ' report as tables 1 and 2.
            daempresa = New SqlClient.SqlCommand("SELECT * FROM EMPRESA where codigoempresa=@empresa" & "", Datos.db)
            daempresa.Parameters.AddWithValue("@empresa", CInt(Datos.CodigoEmpresa))
            Dim dadaempresa As New SqlClient.SqlDataAdapter(daempresa)
            Dim dtempresa As New DataTable
            dadaempresa.Fill(dtempresa)

            Dim datexto As SqlClient.SqlCommand
            datexto = New SqlClient.SqlCommand("SELECT * FROM TEXTOFACTURA where empresa=@empresa" & "", Datos.db)
            datexto.Parameters.AddWithValue("@empresa", CInt(Datos.CodigoEmpresa))
            Dim dadatexto As New SqlClient.SqlDataAdapter(datexto)
            Dim dttexto As New DataTable
            dadatexto.Fill(dttexto)

            For i = 0 To gridDatos.SelectedRows.Count - 1

                ' The template is chosen again for each invoice, so any earlier value of
                ' reporteFactura is overwritten here.
                If rbNormal.Checked Then
                    reporteFactura = "formula33derechos"
                Else
                    reporteFactura = "formula33"
                End If

                ' When VariosTipoReport() returns 1, the client's VariosTipoReport letter picks a
                ' template variant; a blank letter falls back to "A". "A" leaves the base template
                ' unchanged.
                If VariosTipoReport() = 1 Then
                    If dtdatos.Rows(gridDatos.SelectedRows(i)).Item("VariosTipoReport").ToString <> "" Then
                        Tipo = dtdatos.Rows(gridDatos.SelectedRows(i)).Item("VariosTipoReport")
                    Else
                        Tipo = "A"
                    End If
                Else
                    Tipo = "A"
                End If

                reporteFactura = GLB_RPTRUT & reporteFactura & ".rpt"
                If Tipo <> "A" Then
                    ' Any other letter is inserted before the extension. For example, with Tipo
                    ' "B", "formula33.rpt" under GLB_RPTRUT becomes "formula33B.rpt".
                    reporteFactura = reporteFactura.Substring(0, reporteFactura.Length - 4) & Tipo & ".rpt"
                End If

                lblProgreso.Text = "Cargando Plantilla de Factura ..."
                PanelInformacion.Refresh()
                lblProgreso.Refresh()
                ' The template is reloaded only when its path differs from the previous invoice's.
                ' The old ReportDocument is disposed before it is replaced.
                If ReportActualFac <> reporteFactura Then
                    ReportActualFac = reporteFactura
                    If myReportActualFac IsNot Nothing Then myReportActualFac.Dispose()
                    myReportActualFac = New ReportDocument
                    myReportActualFac.Load(reporteFactura)


                End If

                lblProgreso.Text = "Procesando Factura " & i + 1 & " de " & gridDatos.SelectedRows.Count & " ..."
                lblProgreso.Refresh()

                ' Reset for each invoice; DatosError sets it when any later step for this invoice
                ' fails.
                ErrorActual = False

                Dim NumeroFactura As Integer = dtdatos.Rows(gridDatos.SelectedRows(i)).Item("Factura")
                Dim NumeroCliente As Integer = dtdatos.Rows(gridDatos.SelectedRows(i)).Item("Cliente")


                ' Kept at form level so DatosError can name the invoice and client that failed.
                FactuActual = NumeroFactura
                ClienteActual = NumeroCliente

                pbr.Value = i + 1
                Label2.Refresh()


                ' The view is dropped and recreated to hold only this invoice's row from the
                ' temporary table. The numbers are inlined into the statement because a view
                ' definition cannot take parameters.
                Datos.BorrarVista("impfacturas")
                tablaControl = "Select * from " & tablaTemporal & "  where fac_cliente=" & NumeroCliente & " and fac_numero=" & NumeroFactura & "" & ""
                comando.CommandText = "CREATE VIEW impfacturas AS " & tablaControl & ""
                If Datos.db.State <> ConnectionState.Open Then
                    Datos.db.Open()
                End If
                comando.CommandTimeout = 0
                comando.ExecuteNonQuery()

                Dim dato As String

                ' Each folder level is checked and created in turn before the PDF path is built
                ' under the second one.
                ReportPath = AppPath(0) & "\FacturasPDF"
                If Directory.Exists(ReportPath) = False Then
                    MkDir(ReportPath)
                End If

                ReportPath = AppPath(0) & "\FacturasPDF\DerechosyVarios"
                If Directory.Exists(ReportPath) = False Then
                    MkDir(ReportPath)
                End If

                ' The file is named Cliente_Factura.pdf; client 5 and invoice 10 give "5_10.pdf".
                ' Any existing file with that name is deleted first, so the export writes a fresh
                ' one.
                dato = ReportPath & "\" & NumeroCliente & "_" & NumeroFactura & ".pdf"
                If Dir(dato) <> "" Then
                    Kill(dato)
                End If

                Dim dafacturasgas3 As SqlClient.SqlCommand
                ' The "normal" option reads ConFacturasDerechos, matching the formula33derechos
                ' template chosen above; otherwise ConFacturas is read.
                If rbNormal.Checked Then
                    dafacturasgas3 = New SqlClient.SqlCommand("SELECT * FROM ConFacturasDerechos where fac_empresa=@empresa" & "", Datos.db)

                Else

                    dafacturasgas3 = New SqlClient.SqlCommand("SELECT * FROM ConFacturas where fac_empresa=@empresa" & "", Datos.db)

                End If
                dafacturasgas3.Parameters.AddWithValue("@empresa", CInt(Datos.CodigoEmpresa))

                Dim dafacturasgas23 As New SqlClient.SqlDataAdapter(dafacturasgas3)
                Dim dtfacturasgas23 As New DataTable
                dafacturasgas23.Fill(dtfacturasgas23)

                ' The table indexes must match the order of tables defined in the loaded template.
                myReportActualFac.Database.Tables(0).SetDataSource(dtfacturasgas23)
                myReportActualFac.Database.Tables(1).SetDataSource(dtempresa)
                myReportActualFac.Database.Tables(2).SetDataSource(dttexto)

                If optCon.Checked Then
                    ' The formula text is given in quotes so the report receives a string
                    ' constant, 'S' or 'N'.
                    myReportActualFac.DataDefinition.FormulaFields.Item("CON").Text = "'S'"
                Else
                    myReportActualFac.DataDefinition.FormulaFields.Item("CON").Text = "'N'"
                End If

                myReportActualFac.ExportToDisk(ExportFormatType.PortableDocFormat, dato)

                ' On success, the stored path, today's date as dd/MM/yyyy and the current user are
                ' saved. After a failure, those columns are cleared so the row shows no PDF (Boton
                ' 0). Both updates match on company and invoice number.
                If ErrorActual = False Then
                    Dim comandoa As SqlClient.SqlCommand
                    comandoa = New SqlClient.SqlCommand("UPDATE FacturasPDFClientesVarios SET NOMBREPDF=@nombrepdf,FECHAGENERADO='" & Format(DateTime.Parse(Now), "dd/MM/yyyy") & "', GESTORGENERADO=@gestor WHERE EMPRESA=@empresa AND FACTURA=" & NumeroFactura & " ", db)
                    comandoa.Parameters.AddWithValue("@nombrepdf", dato)
                    comandoa.Parameters.AddWithValue("@gestor", CInt(Datos.CodigoUsuario))
                    comandoa.Parameters.AddWithValue("@empresa", CInt(Datos.CodigoEmpresa))
                    If Datos.db.State <> ConnectionState.Open Then
                        Datos.db.Open()
                    End If
                    comandoa.ExecuteNonQuery()

                Else
                    Dim comandoa As SqlClient.SqlCommand
                    comandoa = New SqlClient.SqlCommand("UPDATE FacturasPDFClientesVarios SET NOMBREPDF='',FECHAGENERADO=null, GESTORGENERADO=null WHERE EMPRESA=@empresa AND FACTURA=" & NumeroFactura & " ", db)
                    comandoa.Parameters.AddWithValue("@empresa", CInt(Datos.CodigoEmpresa))
                    If Datos.db.State <> ConnectionState.Open Then
                        Datos.db.Open()
                    End If
                    comandoa.ExecuteNonQuery()

                End If

                ' Per-invoice tables are released and a collection is forced before the next
                ' invoice is loaded.
                dafacturasgas3 = Nothing
                dafacturasgas23 = Nothing
                dtfacturasgas23 = Nothing
                GC.Collect()


            Next

            daempresa = Nothing
            dadaempresa = Nothing
            dtempresa = Nothing

            datexto = Nothing
            dadatexto = Nothing
            dttexto = Nothing


            ' After the loop, the last template is disposed, and the view and temporary table are
            ' dropped so the next run starts clean.
            myReportActualFac.Dispose()
            GC.Collect()
            myReportActualFac = Nothing

            Datos.BorrarVista("impfacturas")
            Datos.BorrarTabla(tablaTemporal)

            If ErrorA3 = True Then

                ' The StreamWriter constructor with only a path overwrites any earlier log. The
                ' file is then opened with its associated program.
                Dim oArchivo As StreamWriter = New StreamWriter(AppPath(1) & "logExportacionPDF.txt")
                oArchivo.WriteLine(strError)
                oArchivo.Flush()
                oArchivo.Close()
                MessageBox.Show("Se produjo algún error durante el proceso, puede consultar el log en: " & AppPath(1) & "logExportacionPDF.txt" & "", "Welnerio")
                Process.Start(AppPath(1) & "logExportacionPDF.txt")
            Else
                MessageBox.Show("Proceso Terminado Correctamente", "Welnerio")
            End If

            PanelInformacion.Visible = False
            ' The grid is requeried so the new PDF names and generation dates appear.
            MostrarDatos()

        Else
            Exit Sub
        End If


' On an error this marks the whole run and the current invoice as failed and appends a line such
' as "Cliente: 5, Factura:10. " plus the error text. Resume Next then continues with the statement
' after the failing one.
DatosError:
        ErrorA3 = True
        ErrorActual = True
        strError = strError & "Cliente: " & ClienteActual & ", Factura:" & FactuActual & ". " & Err.Description & vbCrLf
        Resume Next
    End Sub

    ''' <summary>
    ''' Handles the Click event of the three ordering options. Each click requeries the grid with
    ''' the new sort.
    ''' </summary>
    Private Sub ordenCliente_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ordenFactura.Click, ordenFechaFactura.Click, ordenCliente.Click
        On Error GoTo DatosError
        MostrarDatos()
        Exit Sub
DatosError:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Handles the Click event of the all, pending and sent options. Each click requeries the grid,
    ''' which also enables the Enviar and Convertir buttons when the pending option is chosen.
    ''' </summary>
    Private Sub filtroEmail_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles filtroEnviadas.Click, filtroPendientes.Click, filtroTodas.Click
        On Error GoTo DatosError
        MostrarDatos()
        Exit Sub
DatosError:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub


End Class
