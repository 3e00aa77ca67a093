' Filters imported gas invoice records for the current company and shows them in a grid, then lets
' the user open any invoice's stored XML. The filter button copies the chosen invoice type and
' incidence code into form fields, locks the buttons and starts a background worker. CargaGrid
' reads those fields and the filter controls, queries FacturasXML, and looks up each invoice's
' customer name and address separately. It then binds a display table to gridDatos. The three type
' radio buttons refill the invoice-type list, and the grid's button handler writes the selected
' row's XML to a temporary file and opens it.
Imports System.Data.SqlClient

Partial Public Class FacturasXml_GAS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds every filter as a LIKE pattern by appending "%" to a value or to "%" itself, so "%"
    ''' means no restriction. It runs one main query and one customer lookup per returned row, then
    ''' binds the grid. Any failure along the way, such as a non-numeric customer code, shows a
    ''' message and leaves the grid as it was.
    ''' </summary>
    Private Sub CargaGrid()
        Dim Estado As String
        Dim desde As DateTime
        Dim hasta As DateTime
        Dim desdeF As DateTime
        Dim hastaF As DateTime
        Dim tipo As String
        Dim codTipo As String
        Dim cliente As Integer
        Try
            ' When none of the first three state buttons is checked, the last branch assumes
            ' "Rechazado". Patterns match by prefix, e.g. "Abierto" becomes "Abierto%".
            If rbTodos.Checked Then
                Estado = "%"
            Else
                If rbAbierto.Checked Then
                    Estado = "Abierto"
                Else
                    If rbCerrado.Checked Then
                        Estado = "Procesado"
                    Else
                        Estado = "Rechazado"
                    End If
                End If
            End If
            ' The import-date bounds drop the time part, so both become midnight of the chosen
            ' days. The invoice-date bounds keep whatever time the pickers hold.
            desde = tpDesde.Value.Date
            hasta = tpHasta.Value.Date
            desdeF = dtDesde.Value
            hastaF = dtHasta.Value
            If rbTipoTodos.Checked Then
                tipo = "%"
            Else
                If rbEnergia.Checked Then
                    ' The gas imports store their toll invoices with the type "Peaje".
                    tipo = "Peaje"
                Else
                    tipo = "Varios"
                End If
            End If
            If cbTipoFacturaText = "Todos" Then
                codTipo = "%"
            Else
                codTipo = cbTipoFacturaText
            End If
            ' An empty CUPS box leaves "%", which becomes "%%" and matches every CUPS. Typed text
            ' is matched as a prefix.
            Dim cups As String = "%"
            If tbCups.Text <> "" Then
                cups = tbCups.Text
            End If
            ' CInt throws on non-numeric text, and the Catch below reports it. Zero or a negative
            ' code skips the customer condition entirely, because only cliente > 0 adds
            ' "codCliente=@cliente".
            If tbCodigo.Text <> "" Then
                cliente = CInt(tbCodigo.Text)
            Else
                cliente = 0
            End If

            Dim dtRes As DataTable
            ' The two branches differ only in "codigoIncidencia>0", which keeps rows that have an
            ' incidence. Inside each branch, the customer filter picks one of two SQL texts and
            ' adds @cliente only to the one that uses it.
            If (cbIncidencias.Checked) Then
                Dim sConsulta As SqlClient.SqlCommand
                If cliente > 0 Then
                    sConsulta = New SqlCommand("SELECT * FROM FacturasXML where Empresa=@empresa and Estado like @estado and TipoFichero like @tipo and CodTipoFactura like @codTipo and FechaImportacion>=@desde and FechaImportacion<=@hasta and FechaFactura>=@desdeF and FechaFactura<=@hastaF and codigoIncidencia>0 and codigoIncidencia like @codIn and CUPS like @cups and codCliente=@cliente order by codCliente, FechaFactura, NumFactura", Datos.db)
                    sConsulta.Parameters.Add("@cliente", SqlDbType.Int).Value = cliente
                Else
                    sConsulta = New SqlCommand("SELECT * FROM FacturasXML where Empresa=@empresa and Estado like @estado and TipoFichero like @tipo and CodTipoFactura like @codTipo and FechaImportacion>=@desde and FechaImportacion<=@hasta and FechaFactura>=@desdeF and FechaFactura<=@hastaF and codigoIncidencia>0 and codigoIncidencia like @codIn and CUPS like @cups order by codCliente, FechaFactura, NumFactura", Datos.db)
                End If
                sConsulta.Parameters.Add("@estado", SqlDbType.NVarChar).Value = Estado & "%"
                sConsulta.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = tipo & "%"
                sConsulta.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = codTipo & "%"
                sConsulta.Parameters.Add("@desde", SqlDbType.DateTime).Value = desde
                sConsulta.Parameters.Add("@hasta", SqlDbType.DateTime).Value = hasta
                sConsulta.Parameters.Add("@desdeF", SqlDbType.DateTime).Value = desdeF
                sConsulta.Parameters.Add("@hastaF", SqlDbType.DateTime).Value = hastaF
                ' Unlike the other pattern parameters, no "%" is appended here, so the pattern is
                ' exactly whatever setCodIncidencia left in codIncidencia.
                sConsulta.Parameters.Add("@codIn", SqlDbType.NVarChar).Value = codIncidencia.ToString
                sConsulta.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                sConsulta.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups & "%"
                Dim adatper As New SqlDataAdapter(sConsulta)
                Dim dtbuilder As New SqlCommandBuilder(adatper)
                dtRes = New DataTable()
                adatper.Fill(dtRes)
            Else
                Dim sConsulta As SqlClient.SqlCommand
                If cliente > 0 Then
                    sConsulta = New SqlCommand("SELECT * FROM FacturasXML where Empresa=@empresa and Estado like @estado and TipoFichero like @tipo and CodTipoFactura like @codTipo and FechaImportacion>=@desde and FechaImportacion<=@hasta and FechaFactura>=@desdeF and FechaFactura<=@hastaF and codigoIncidencia like @codIn and CUPS like @cups and codCliente=@cliente order by codCliente, FechaFactura, NumFactura", Datos.db)
                    sConsulta.Parameters.Add("@cliente", SqlDbType.Int).Value = cliente
                Else
                    sConsulta = New SqlCommand("SELECT * FROM FacturasXML where Empresa=@empresa and Estado like @estado and TipoFichero like @tipo and CodTipoFactura like @codTipo and FechaImportacion>=@desde and FechaImportacion<=@hasta and FechaFactura>=@desdeF and FechaFactura<=@hastaF and codigoIncidencia like @codIn and CUPS like @cups order by codCliente, FechaFactura, NumFactura", Datos.db)
                End If
                sConsulta.Parameters.Add("@estado", SqlDbType.NVarChar).Value = Estado & "%"
                sConsulta.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = tipo & "%"
                sConsulta.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = codTipo & "%"
                sConsulta.Parameters.Add("@desde", SqlDbType.DateTime).Value = desde
                sConsulta.Parameters.Add("@hasta", SqlDbType.DateTime).Value = hasta
                sConsulta.Parameters.Add("@desdeF", SqlDbType.DateTime).Value = desdeF
                sConsulta.Parameters.Add("@hastaF", SqlDbType.DateTime).Value = hastaF
                sConsulta.Parameters.Add("@codIn", SqlDbType.NVarChar).Value = codIncidencia.ToString
                sConsulta.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                sConsulta.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups & "%"
                Dim adatper As New SqlDataAdapter(sConsulta)
                Dim dtbuilder As New SqlCommandBuilder(adatper)
                dtRes = New DataTable()
                adatper.Fill(dtRes)
            End If

            ' Display table with friendly column headings. Its column order is the grid's column
            ' order, and "Codigo Cliente" is kept as text.
            Dim DT As New DataTable

            DT.Columns.Add(New DataColumn("Nombre Fichero", Type.GetType("System.String")))
            DT.Columns.Add(New DataColumn("Fecha Importacion", Type.GetType("System.DateTime")))
            DT.Columns.Add(New DataColumn("Tipo Fichero", Type.GetType("System.String")))
            DT.Columns.Add(New DataColumn("Codigo Factura", Type.GetType("System.String")))
            DT.Columns.Add(New DataColumn("Estado", Type.GetType("System.String")))
            DT.Columns.Add(New DataColumn("CUPS", Type.GetType("System.String")))
            DT.Columns.Add(New DataColumn("Codigo Cliente", Type.GetType("System.String")))
            DT.Columns.Add(New DataColumn("Nombre Cliente", Type.GetType("System.String")))
            DT.Columns.Add(New DataColumn("Direccion", Type.GetType("System.String")))
            DT.Columns.Add(New DataColumn("Fecha Factura", Type.GetType("System.DateTime")))
            DT.Columns.Add(New DataColumn("Fichero", Type.GetType("System.String")))
            DT.Columns.Add(New DataColumn("CodigoIncidencia", Type.GetType("System.Int32")))
            DT.Columns.Add(New DataColumn("TextoIncidencia", Type.GetType("System.String")))
            DT.Columns.Add(New DataColumn("NumFactura", Type.GetType("System.String")))
            DT.Columns.Add(New DataColumn("CodEmisora", Type.GetType("System.String")))
            DT.Columns.Add(New DataColumn("Pseudofactura", Type.GetType("System.String")))

            ' conta ends up equal to the number of rows added to the grid.
            conta = 0
            For Each dr As DataRow In dtRes.Rows
                ' Looks up one customer per invoice row. The inner joins return nothing when the
                ' customer has no matching street or city row, and the name and address are then
                ' left blank.
                Dim consulta2 As New SqlClient.SqlCommand("SELECT  dbo.Abonados.CodAbonado, dbo.abonados.NombreAbonado, dbo.Abonados.CUPS, dbo.DOMICILIOS.nombreCalle, dbo.Abonados.NumDomicilio, dbo.Abonados.extnumerodomici1, dbo.Ciudades.[texto-ciudad] FROM dbo.Abonados INNER JOIN dbo.DOMICILIOS ON dbo.Abonados.empresa = dbo.DOMICILIOS.Empresa AND dbo.Abonados.Ciudad = dbo.DOMICILIOS.Ciudad AND dbo.Abonados.Domicilio = dbo.DOMICILIOS.Codigo INNER JOIN dbo.Ciudades ON dbo.Abonados.empresa = dbo.Ciudades.empresa AND dbo.Abonados.Ciudad = dbo.Ciudades.codigo where abonados.empresa=@empresa and codAbonado=@codAbonado", Datos.db)
                consulta2.Parameters.AddWithValue("@empresa", Datos.CodigoEmpresa)
                consulta2.Parameters.AddWithValue("@codAbonado", dr("codCliente").ToString)
                Dim Adatper2 As New SqlClient.SqlDataAdapter(consulta2)
                Dim dtBuilder2 As New SqlClient.SqlCommandBuilder(Adatper2)
                Dim dtRes2 As New DataTable
                Adatper2.Fill(dtRes2)

                Dim row As DataRow = DT.NewRow()
                row.Item("Nombre Fichero") = dr("NombreFichero")
                row.Item("Fecha Importacion") = dr("FechaImportacion")
                row.Item("Tipo Fichero") = dr("TipoFichero")
                row.Item("Codigo Factura") = dr("CodTipoFactura")
                row.Item("Estado") = dr("Estado")
                row.Item("CUPS") = dr("CUPS")
                row.Item("Codigo Cliente") = dr("CodCliente")
                If dtRes2.Rows.Count = 0 Then
                    row.Item("Nombre Cliente") = ""
                    row.Item("Direccion") = ""
                Else
                    row.Item("Nombre Cliente") = dtRes2.Rows(0)("NombreAbonado")
                    ' The address is the street name, followed by ", " and the extra number field
                    ' only when that field is not empty. For example, a street "Mayor" with extra
                    ' "3B" gives "Mayor, 3B".
                    If dtRes2.Rows(0)("extnumerodomici1").ToString = "" Then
                        row.Item("Direccion") = dtRes2.Rows(0)("nombreCalle")
                    Else
                        row.Item("Direccion") = dtRes2.Rows(0)("nombreCalle") & ", " & dtRes2.Rows(0)("extnumerodomici1")
                    End If
                End If
                row.Item("Fecha Factura") = dr("FechaFactura")
                row.Item("Fichero") = dr("Fichero")
                ' DataRow column names are matched without regard to case, so this fills
                ' "CodigoIncidencia", and "PseudoFactura" below fills "Pseudofactura".
                row.Item("codigoIncidencia") = dr("codigoIncidencia")
                row.Item("TextoIncidencia") = dr("TextoIncidencia")
                row.Item("NumFactura") = dr("NumFactura")
                row.Item("CodEmisora") = dr("CodEmisora")
                row.Item("PseudoFactura") = dr("PseudoFactura")
                DT.Rows.Add(row)
                conta += 1
            Next

            gridDatos.SetDataBinding(DT, "", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' The combo text is copied and setCodIncidencia is called before the worker starts, so the
    ''' values CargaGrid reads are already in place. bloqueaBotones keeps a second click from
    ''' starting the worker while it is still running, which RunWorkerAsync would reject.
    ''' </summary>
    Private Sub btnFiltrar_Click(sender As Object, e As EventArgs) Handles btnFiltrar.Click
        accion = "Filtrando..."
        lbCargando.Text = accion
        Panel10.Visible = True
        cbTipoFacturaText = cbTipoFactura.Text
        setCodIncidencia()
        bloqueaBotones()
        CargarGridbg.RunWorkerAsync()
    End Sub

    Private Sub rbEnergia_CheckedChanged(sender As Object, e As EventArgs) Handles rbEnergia.CheckedChanged
        cbTipoFactura.Items.Clear()
        cbTipoFactura.Items.Add("Todos")
        cbTipoFactura.Items.Add("Normal")
        cbTipoFactura.Items.Add("Pseudofactura")
        cbTipoFactura.Items.Add("Agregada")
        cbTipoFactura.Items.Add("Sin tipo")
        cbTipoFactura.Text = "Todos"
    End Sub

    ''' <summary>
    ''' Miscellaneous invoices get only the service and charge types.
    ''' </summary>
    Private Sub rbVarios_CheckedChanged(sender As Object, e As EventArgs) Handles rbVarios.CheckedChanged
        cbTipoFactura.Items.Clear()
        cbTipoFactura.Items.Add("Todos")
        cbTipoFactura.Items.Add("Derechos de Contratación")
        cbTipoFactura.Items.Add("Depósito de Garantía")
        cbTipoFactura.Items.Add("Inspección")
        cbTipoFactura.Items.Add("Atenciones(verificaciones)")
        cbTipoFactura.Items.Add("Indemnización")
        cbTipoFactura.Items.Add("Intereses de demora")
        cbTipoFactura.Items.Add("Servicios")
        cbTipoFactura.Text = "Todos"
    End Sub

    ''' <summary>
    ''' "All types" lists the energy and miscellaneous entries together, in the same order as the
    ''' two handlers above.
    ''' </summary>
    Private Sub rbTipoTodos_CheckedChanged(sender As Object, e As EventArgs) Handles rbTipoTodos.CheckedChanged
        cbTipoFactura.Items.Clear()
        cbTipoFactura.Items.Add("Todos")
        cbTipoFactura.Items.Add("Normal")
        cbTipoFactura.Items.Add("Pseudofactura")
        cbTipoFactura.Items.Add("Agregada")
        cbTipoFactura.Items.Add("Sin tipo")
        cbTipoFactura.Items.Add("Derechos de Contratación")
        cbTipoFactura.Items.Add("Depósito de Garantía")
        cbTipoFactura.Items.Add("Inspección")
        cbTipoFactura.Items.Add("Atenciones(verificaciones)")
        cbTipoFactura.Items.Add("Indemnización")
        cbTipoFactura.Items.Add("Intereses de demora")
        cbTipoFactura.Items.Add("Servicios")
        cbTipoFactura.Text = "Todos"
    End Sub

    ''' <summary>
    ''' Bookmark is used as the row index into the bound DataTable, whose "Fichero" column holds the
    ''' invoice XML as text. If that XML does not parse, LoadXml throws and the message is shown.
    ''' </summary>
    Private Sub gridDatos_ButtonClick(sender As Object, e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles gridDatos.ButtonClick
        Try
            Dim pos As Integer = gridDatos.Bookmark
            Dim doc As New System.Xml.XmlDocument
            doc.LoadXml(gridDatos.DataSource.Rows(pos).Item("Fichero"))
            ' Always writes to the same file name, so each click overwrites the previous invoice.
            doc.Save(carpetaTemporal & "\Factura.xml")

            ' Starting a process with a file name opens the file in the program the system
            ' associates with .xml files. Disposing the Process object here does not close that
            ' program.
            Using pAvisos As New Process
                With pAvisos
                    .StartInfo.FileName = carpetaTemporal & "\Factura.xml"
                    .Start()
                End With
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form without stopping a worker that may still be loading the grid.
    ''' </summary>
    Private Sub btnSalir_Click(sender As Object, e As EventArgs) Handles btnSalir.Click
        Me.Close()
    End Sub
End Class
