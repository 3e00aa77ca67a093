' Loads invoice records from the FacturasXML table into the form's grid, filtered by the controls
' on the form. CargaGrid turns each control's state into a SQL LIKE pattern or a date bound. It
' picks one of eight query texts depending on three things: whether only incidents are wanted,
' whether a client code was typed, and whether PeriodoFacturacion is set. It then looks up each
' returned client's name and street in Abonados, DOMICILIOS and Ciudades, one query per invoice.
' The result is copied into a display table with spaced headers and bound to gridDatos, and the
' form field conta ends holding the number of rows loaded.
Imports System.Data.SqlClient
Imports C1.Win.C1TrueDBGrid
Imports ClosedXML.Excel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class FacturasXml2017
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the filter controls, runs the matching invoice query on the shared connection db,
    ''' enriches each row with client data and rebinds gridDatos. Because SetDataBinding is the last
    ''' step inside the Try, any failure leaves the grid showing its previous data.
    ''' </summary>
    Private Sub CargaGrid()
        Try
            Dim estado As String
            If rbTodos.Checked Then
                estado = "%"
            Else
                If rbAbierto.Checked Then
                    estado = "Abierto"
                Else
                    If rbCerrado.Checked Then
                        estado = "Procesado"
                    Else
                        estado = "Rechazado"
                    End If
                End If
            End If

            Dim desde As Date
            Dim hasta As Date
            ' Both bounds are truncated to midnight. Imports are stamped with the import day at
            ' midnight, so the <= below keeps the imports of the "hasta" day.
            desde = tpDesde.Value.Date
            hasta = tpHasta.Value.Date

            Dim desdeF As Date
            Dim hastaF As Date
            ' desdeF keeps the picker's full value, including time of day, unlike the truncated
            ' import bounds above.
            desdeF = dtDesde.Value
            ' The upper invoice date is taken from dtHasta only when txtFechaHasta has text.
            ' Otherwise it uses the largest SQL Server datetime, so the range stays open-ended.
            If txtFechaHasta.Text <> "" Then
                hastaF = dtHasta.Value
            Else
                hastaF = System.Data.SqlTypes.SqlDateTime.MaxValue.Value
            End If

            Dim tipo As String
            ' The file type is matched as a prefix: "Energia%" or "Varios%", or "%%" for all
            ' types.
            If rbTipoTodos.Checked Then
                tipo = "%"
            Else
                If rbEnergia.Checked Then
                    tipo = "Energia"
                Else
                    tipo = "Varios"
                End If
            End If

            Dim codTipo As String
            If cbTipoFacturaText = "Todos" Then
                codTipo = "%"
            Else
                codTipo = cbTipoFacturaText
            End If

            Dim cups As String
            ' An empty CUPS box becomes "%%" and matches all rows. Typed text is a prefix, so
            ' "ES00" matches every CUPS starting with it.
            cups = "%"
            If tbCups.Text <> "" Then cups = tbCups.Text

            Dim cliente As Integer
            ' Non-numeric text makes CInt throw, which ends in the Catch message. A value of 0 or
            ' below selects the queries without a client condition.
            If tbCodigo.Text <> "" Then
                cliente = CInt(tbCodigo.Text)
            Else
                cliente = 0
            End If

            'Obtener facturas 
            Dim comando As Object
            Dim dt As DataTable
            ' Eight query texts share the same base filters. The incidents branch adds
            ' codigoIncidencia>0, a positive client code adds codCliente=@cliente, and a non-empty
            ' PeriodoFacturacion adds a join to Abonados on empresa and client code plus an exact
            ' period match. Selecting FacturasXML.* in the join keeps the same column set as
            ' Select *, which the copy loop below depends on.
            If cbIncidencias.Checked Then
                If cliente > 0 Then
                    If PeriodoFacturacion <> "" Then
                        comando = New SqlCommand("Select Facturasxml.* FROM FacturasXML inner join Abonados On Facturasxml.empresa=Abonados.empresa And FacturasXML.CodCliente=Abonados.codabonado where FacturasXML.Empresa=@empresa And FacturasXML.Estado Like @estado And FacturasXML.TipoFichero Like @tipo And FacturasXML.CodTipoFactura Like @codTipo And FacturasXML.FechaImportacion>=@desde And FacturasXML.FechaImportacion<=@hasta And FacturasXML.FechaFactura>=@desdeF And FacturasXML.FechaFactura<=@hastaF And FacturasXML.codigoIncidencia>0 And FacturasXML.codigoIncidencia Like @codIn And FacturasXML.CUPS Like @cups And FacturasXML.codCliente=@cliente And Abonados.periodoFacturacion=@Periodo order by FacturasXML.codCliente, FacturasXml.FechaFactura, FacturasXml.NumFactura", db)
                        comando.Parameters.Add("@cliente", SqlDbType.Int).value = cliente
                        comando.parameters.add("@Periodo", SqlDbType.NVarChar).value = PeriodoFacturacion
                    Else
                        comando = New SqlCommand("Select * FROM FacturasXML where Empresa=@empresa And Estado Like @estado And TipoFichero Like @tipo And CodTipoFactura Like @codTipo And FechaImportacion>=@desde And FechaImportacion<=@hasta And FechaFactura>=@desdeF And FechaFactura<=@hastaF And codigoIncidencia>0 And codigoIncidencia Like @codIn And CUPS Like @cups And codCliente=@cliente order by codCliente, FechaFactura, NumFactura", db)
                        comando.Parameters.Add("@cliente", SqlDbType.Int).value = cliente
                    End If
                Else
                    If PeriodoFacturacion <> "" Then
                        comando = New SqlCommand("Select Facturasxml.* FROM FacturasXML inner join Abonados On Facturasxml.empresa=Abonados.empresa And FacturasXML.CodCliente=Abonados.codabonado where FacturasXML.Empresa=@empresa And FacturasXML.Estado Like @estado And FacturasXML.TipoFichero Like @tipo And FacturasXML.CodTipoFactura Like @codTipo And FacturasXML.FechaImportacion>=@desde And FacturasXML.FechaImportacion<=@hasta And FechaFactura>=@desdeF And FacturasXML.FechaFactura<=@hastaF And FacturasXML.codigoIncidencia>0 And FacturasXML.codigoIncidencia Like @codIn And FacturasXML.CUPS Like @cups And Abonados.periodoFacturacion=@Periodo order by FacturasXML.codCliente, FacturasXml.FechaFactura, FacturasXml.NumFactura", db)
                        comando.parameters.add("@Periodo", SqlDbType.NVarChar).value = PeriodoFacturacion
                    Else
                        comando = New SqlCommand("Select * FROM FacturasXML where Empresa=@empresa And Estado Like @estado And TipoFichero Like @tipo And CodTipoFactura Like @codTipo And FechaImportacion>=@desde And FechaImportacion<=@hasta And FechaFactura>=@desdeF And FechaFactura<=@hastaF And codigoIncidencia>0 And codigoIncidencia Like @codIn And CUPS Like @cups order by codCliente, FechaFactura, NumFactura", db)
                    End If
                End If
                ' Every text filter gets a trailing "%", so each one is a prefix match. The
                ' parameters shared by all query texts are added only after the branch has chosen
                ' the text.
                comando.Parameters.Add("@estado", SqlDbType.NVarChar).Value = estado & "%"
                comando.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = tipo & "%"
                comando.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = codTipo & "%"
                comando.Parameters.Add("@desde", SqlDbType.DateTime).Value = desde
                comando.Parameters.Add("@hasta", SqlDbType.DateTime).Value = hasta
                comando.Parameters.Add("@desdeF", SqlDbType.DateTime).Value = desdeF
                comando.Parameters.Add("@hastaF", SqlDbType.DateTime).Value = hastaF
                ' codigoIncidencia is compared with LIKE on its text form, so a value of 1 gives
                ' "1%", which also matches 10 or 12.
                comando.Parameters.Add("@codIn", SqlDbType.NVarChar).Value = codIncidencia.ToString & "%"
                comando.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                comando.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups & "%"
                Dim da As New SqlDataAdapter(comando)
                Dim dat As New SqlCommandBuilder(da)
                dt = New DataTable
                da.Fill(dt)

            Else
                If cliente > 0 Then
                    If PeriodoFacturacion <> "" Then
                        comando = New SqlCommand("Select Facturasxml.* FROM FacturasXML inner join Abonados On Facturasxml.empresa=Abonados.empresa And FacturasXML.CodCliente=Abonados.codabonado where FacturasXML.Empresa=@empresa And FacturasXML.Estado Like @estado And FacturasXML.TipoFichero Like @tipo And FacturasXML.CodTipoFactura Like @codTipo And FacturasXML.FechaImportacion>=@desde And FacturasXML.FechaImportacion<=@hasta And FacturasXML.FechaFactura>=@desdeF And FacturasXML.FechaFactura<=@hastaF And FacturasXML.codigoIncidencia Like @codIn And FacturasXML.CUPS Like @cups And FacturasXML.codCliente=@cliente And Abonados.periodoFacturacion=@Periodo order by FacturasXML.codCliente, FacturasXml.FechaFactura, FacturasXml.NumFactura", db)
                        comando.parameters.add("@Periodo", SqlDbType.NVarChar).value = PeriodoFacturacion
                    Else
                        comando = New SqlCommand("Select * FROM FacturasXML where Empresa=@empresa And Estado Like @estado And TipoFichero Like @tipo And CodTipoFactura Like @codTipo And FechaImportacion>=@desde And FechaImportacion<=@hasta And FechaFactura>=@desdeF And FechaFactura<=@hastaF And codigoIncidencia Like @codIn And CUPS Like @cups And codCliente=@cliente order by codCliente, FechaFactura, NumFactura", db)
                    End If
                    ' @cliente is added only here because only the two client-specific texts in
                    ' this branch reference it.
                    comando.Parameters.Add("@cliente", SqlDbType.Int).value = cliente
                Else
                    If PeriodoFacturacion <> "" Then
                        comando = New SqlCommand("Select Facturasxml.* FROM FacturasXML inner join Abonados On Facturasxml.empresa=Abonados.empresa And FacturasXML.CodCliente=Abonados.codabonado where FacturasXML.Empresa=@empresa And FacturasXML.Estado Like @estado And FacturasXML.TipoFichero Like @tipo And FacturasXML.CodTipoFactura Like @codTipo And FacturasXML.FechaImportacion>=@desde And FacturasXML.FechaImportacion<=@hasta And FacturasXML.FechaFactura>=@desdeF And FacturasXML.FechaFactura<=@hastaF And FacturasXML.codigoIncidencia Like @codIn And FacturasXML.CUPS Like @cups And Abonados.periodoFacturacion=@Periodo order by FacturasXML.codCliente, FacturasXml.FechaFactura, FacturasXml.NumFactura", db)
                        comando.parameters.add("@Periodo", SqlDbType.NVarChar).value = PeriodoFacturacion
                    Else
                        comando = New SqlCommand("Select * FROM FacturasXML where Empresa=@empresa And Estado Like @estado And TipoFichero Like @tipo And CodTipoFactura Like @codTipo And FechaImportacion>=@desde And FechaImportacion<=@hasta And FechaFactura>=@desdeF And FechaFactura<=@hastaF And codigoIncidencia Like @codIn And CUPS Like @cups order by codCliente, FechaFactura, NumFactura", db)
                    End If
                End If

                comando.Parameters.Add("@estado", SqlDbType.NVarChar).Value = estado & "%"
                comando.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = tipo & "%"
                comando.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = codTipo & "%"
                comando.Parameters.Add("@desde", SqlDbType.DateTime).Value = desde
                comando.Parameters.Add("@hasta", SqlDbType.DateTime).Value = hasta
                comando.Parameters.Add("@desdeF", SqlDbType.DateTime).Value = desdeF
                comando.Parameters.Add("@hastaF", SqlDbType.DateTime).Value = hastaF
                comando.Parameters.Add("@codIn", SqlDbType.NVarChar).Value = codIncidencia.ToString & "%"
                comando.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                comando.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups & "%"
                ' A timeout of 0 lets this query wait without limit. The incidents branch above
                ' keeps the command's default timeout.
                comando.CommandTimeout = 0
                Dim da As New SqlDataAdapter(comando)
                Dim dat As New SqlCommandBuilder(da)
                dt = New DataTable
                da.Fill(dt)

            End If

            'Crear el DataTable que se pondra en el grid
            Dim dt2 As New DataTable
            ' The display table uses header-style names with spaces. Only these fourteen columns
            ' reach the grid, whatever else the query returned.
            dt2.Columns.Add(New DataColumn("Nombre Fichero", Type.GetType("System.String")))
            dt2.Columns.Add(New DataColumn("Fecha Importacion", Type.GetType("System.DateTime")))
            dt2.Columns.Add(New DataColumn("Tipo Fichero", Type.GetType("System.String")))
            dt2.Columns.Add(New DataColumn("Codigo Factura", Type.GetType("System.String")))
            dt2.Columns.Add(New DataColumn("FacturaATR", Type.GetType("System.String")))
            dt2.Columns.Add(New DataColumn("Estado", Type.GetType("System.String")))
            dt2.Columns.Add(New DataColumn("CUPS", Type.GetType("System.String")))
            dt2.Columns.Add(New DataColumn("Codigo Cliente", Type.GetType("System.String")))
            dt2.Columns.Add(New DataColumn("Nombre Cliente", Type.GetType("System.String")))
            dt2.Columns.Add(New DataColumn("Direccion", Type.GetType("System.String")))
            dt2.Columns.Add(New DataColumn("Fecha Factura", Type.GetType("System.DateTime")))
            dt2.Columns.Add(New DataColumn("Fichero", Type.GetType("System.String")))
            dt2.Columns.Add(New DataColumn("CodigoIncidencia", Type.GetType("System.Int32")))
            dt2.Columns.Add(New DataColumn("TextoIncidencia", Type.GetType("System.String")))

            ' conta is reset here and incremented per copied row, so after the loop it equals
            ' dt2.Rows.Count.
            conta = 0
            For Each rw As DataRow In dt.Rows
                Dim dt3 As DataTable
                ' One lookup per invoice row, so a result of N invoices runs N extra queries. Both
                ' joins are inner, so a client without a matching street or city row returns
                ' nothing.
                Dim comm As New SqlCommand("Select  dbo.Abonados.CodAbonado, dbo.abonados.NombreAbonado, dbo.Abonados.CUPS, dbo.DOMICILIOS.nombreCalle, dbo.Abonados.NumDomicilio, dbo.Abonados.extnumerodomici1, dbo.Ciudades.[texto-ciudad] FROM dbo.Abonados INNER JOIN dbo.DOMICILIOS ON dbo.Abonados.empresa = dbo.DOMICILIOS.Empresa AND dbo.Abonados.Ciudad = dbo.DOMICILIOS.Ciudad AND dbo.Abonados.Domicilio = dbo.DOMICILIOS.Codigo INNER JOIN dbo.Ciudades ON dbo.Abonados.empresa = dbo.Ciudades.empresa AND dbo.Abonados.Ciudad = dbo.Ciudades.codigo where abonados.empresa=@empresa and codAbonado=@codAbonado", db)
                comm.Parameters.AddWithValue("@empresa", CodigoEmpresa)
                comm.Parameters.AddWithValue("@codAbonado", rw.Item("codCliente"))
                Dim da As New SqlDataAdapter(comm)
                Dim dat As New SqlCommandBuilder(da)
                dt3 = New DataTable
                da.Fill(dt3)

                Dim nw As DataRow = dt2.NewRow
                nw.Item("Nombre Fichero") = rw.Item("NombreFichero")
                nw.Item("Fecha Importacion") = rw.Item("FechaImportacion")
                nw.Item("Tipo Fichero") = rw.Item("TipoFichero")
                nw.Item("Codigo Factura") = rw.Item("CodTipoFactura")
                nw.Item("FacturaATR") = rw.Item("NumFactura")
                nw.Item("Estado") = rw.Item("Estado")
                nw.Item("CUPS") = rw.Item("CUPS")
                nw.Item("Codigo Cliente") = rw.Item("CodCliente")

                ' With no lookup row the name and address stay empty strings. Otherwise only the
                ' first row is used.
                If dt3.Rows.Count = 0 Then
                    nw.Item("Nombre Cliente") = ""
                    nw.Item("Direccion") = ""
                Else
                    nw.Item("Nombre Cliente") = dt3.Rows(0).Item("NombreAbonado")
                    ' DBNull converts to "", so a null extension is treated like an empty one.
                    ' Street "Mayor" with extension "3B" gives "Mayor, 3B", while an empty
                    ' extension gives just "Mayor".
                    If dt3.Rows(0).Item("extnumerodomici1").ToString = "" Then
                        nw.Item("Direccion") = dt3.Rows(0).Item("nombreCalle")
                    Else
                        nw.Item("Direccion") = dt3.Rows(0).Item("nombreCalle") & ", " & dt3.Rows(0).Item("extnumerodomici1")
                    End If
                End If

                nw.Item("Fecha Factura") = rw.Item("FechaFactura")
                nw.Item("Fichero") = rw.Item("Fichero")
                ' The column was created as "CodigoIncidencia". DataRow lookup by name falls back
                ' to a case-insensitive match, so this different casing still finds it.
                nw.Item("codigoIncidencia") = rw.Item("codigoIncidencia")
                nw.Item("TextoIncidencia") = rw.Item("TextoIncidencia")
                dt2.Rows.Add(nw)

                conta += 1
            Next

            ' Binds the freshly built table with an empty data member, replacing whatever the grid
            ' showed before.
            gridDatos.SetDataBinding(dt2, "", True)

        Catch ex As Exception
            ' Any error, such as a bad client code, an SQL failure or a timeout, only shows its
            ' message in a box titled "Welnerio". Nothing is rethrown.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class
