' Filters the imported invoice XML records in FacturasXML by the form's state, type, subtype,
' date, CUPS, client and incidence controls, and copies each match into two tables built here. The
' first table is bound to the grid; the second, dttexportar, is a form field. btnFiltrar_Click
' copies the combo text and the incidence code into fields, locks the buttons and starts the
' CargarGridbg worker. CargaGrid reads those fields rather than the controls, so they must be set
' before it runs. The type radio buttons reload the subtype combo, and the grid's cell button
' opens the selected row's stored XML from a temporary file.
Imports System.Xml
Partial Public Class FacturasXml_2017_GAS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every text filter has "%" appended and is compared with LIKE, so each works as a prefix
    ''' match. The "%" meaning "any" becomes "%%", which still matches everything; "Abierto" becomes
    ''' "Abierto%". Each invoice row then needs a second query to fetch the client's name and
    ''' address.
    ''' </summary>
    Private Sub CargaGrid()
        Try

            Dim estado As String

            If rbTodos.Checked = True Then
                estado = "%"
            Else
                If rbAbierto.Checked = True Then
                    estado = "Abierto"
                Else
                    If rbCerrado.Checked = True Then
                        estado = "Procesado"
                    Else
                        estado = "Rechazado"
                    End If
                End If
            End If

            ' Import dates are cut to midnight, but invoice dates keep their time. With a "hasta"
            ' picker of 10 March 14:30, @hasta becomes 10 March 00:00, so a row imported at 09:00
            ' that day does not pass FechaImportacion<=@hasta.
            Dim fechaImportacionDesde As Date = tpDesde.Value.Date
            Dim fechaImportacionHasta As Date = tpHasta.Value.Date
            Dim fechaFacturaDesde As Date = dtDesde.Value
            Dim fechaFacturaHasta As Date = dtHasta.Value

            Dim tipo As String

            If rbTipoTodos.Checked = True Then
                tipo = "%"
            Else
                If rbEnergia.Checked = True Then
                    ' The gas imports store their toll invoices with the type "Peaje".
                    tipo = "Peaje"
                Else
                    tipo = "Varios"
                End If
            End If

            Dim codTipo As String
            ' The subtype text comes from a field that btnFiltrar_Click fills from cbTipoFactura,
            ' not from the combo itself.
            If cbTipoFacturaText = "Todos" Then
                codTipo = "%"
            Else
                codTipo = cbTipoFacturaText
            End If

            Dim cups As String

            cups = "%"

            ' An empty CUPS box leaves "%", which matches every CUPS once the trailing "%" is
            ' added.
            If tbCups.Text <> "" Then
                cups = tbCups.Text
            End If

            Dim cliente As Integer

            ' CInt throws on non-numeric text; the Catch below reports it and the grid keeps its
            ' previous data. A value of 0 or below means no client filter, because the client
            ' clause is only added when cliente > 0.
            If tbCodigo.Text <> "" Then
                cliente = CInt(tbCodigo.Text)
            Else
                cliente = 0
            End If


            Dim cm As SqlClient.SqlCommand
            Dim da As SqlClient.SqlDataAdapter
            Dim dc As SqlClient.SqlCommandBuilder

            ' There are four query variants. The incidence checkbox adds codigoIncidencia>0, and a
            ' positive client code adds codCliente=@cliente. Only those client branches add
            ' @cliente, so the parameter exists only when the SQL names it.
            If cbIncidencias.Checked = True Then

                If cliente > 0 Then
                    cm = New SqlClient.SqlCommand("SELECT * FROM FacturasXML where Empresa=@empresa and Estado like @estado and TipoFichero like @tipo and CodTipoFactura like @codTipo and FechaImportacion>=@desde and FechaImportacion<=@hasta and FechaFactura>=@desdeF and FechaFactura<=@hastaF and codigoIncidencia>0 and codigoIncidencia like @codIn and CUPS like @cups and codCliente=@cliente order by codCliente, FechaFactura, NumFactura", db)
                    cm.Parameters.Add("@cliente", SqlDbType.Int).Value = cliente
                Else
                    cm = New SqlClient.SqlCommand("SELECT * FROM FacturasXML where Empresa=@empresa and Estado like @estado and TipoFichero like @tipo and CodTipoFactura like @codTipo and FechaImportacion>=@desde and FechaImportacion<=@hasta and FechaFactura>=@desdeF and FechaFactura<=@hastaF and codigoIncidencia>0 and codigoIncidencia like @codIn and CUPS like @cups order by codCliente, FechaFactura, NumFactura", db)
                End If
                ' A timeout of 0 lets the query run without a time limit.
                cm.CommandTimeout = 0
                cm.Parameters.Add("@estado", SqlDbType.NVarChar).Value = estado & "%"
                cm.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = tipo & "%"
                cm.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = codTipo & "%"
                cm.Parameters.Add("@desde", SqlDbType.DateTime).Value = fechaImportacionDesde
                cm.Parameters.Add("@hasta", SqlDbType.DateTime).Value = fechaImportacionHasta
                cm.Parameters.Add("@desdeF", SqlDbType.DateTime).Value = fechaFacturaDesde
                cm.Parameters.Add("@hastaF", SqlDbType.DateTime).Value = fechaFacturaHasta
                ' codIncidencia is set by setCodIncidencia before the worker starts. Unlike the
                ' other text filters it gets no trailing "%", so it matches exactly unless its
                ' value holds wildcards itself.
                cm.Parameters.Add("@codIn", SqlDbType.NVarChar).Value = codIncidencia.ToString
                cm.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                cm.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups & "%"
                da = New SqlClient.SqlDataAdapter(cm)
                dc = New SqlClient.SqlCommandBuilder(da)

            Else
                If cliente > 0 Then
                    cm = New SqlClient.SqlCommand("SELECT * FROM FacturasXML where Empresa=@empresa and Estado like @estado and TipoFichero like @tipo and CodTipoFactura like @codTipo and FechaImportacion>=@desde and FechaImportacion<=@hasta and FechaFactura>=@desdeF and FechaFactura<=@hastaF and codigoIncidencia like @codIn and CUPS like @cups and codCliente=@cliente order by codCliente, FechaFactura, NumFactura", db)
                    cm.Parameters.Add("@cliente", SqlDbType.Int).Value = cliente
                Else
                    cm = New SqlClient.SqlCommand("SELECT * FROM FacturasXML where Empresa=@empresa and Estado like @estado and TipoFichero like @tipo and CodTipoFactura like @codTipo and FechaImportacion>=@desde and FechaImportacion<=@hasta and FechaFactura>=@desdeF and FechaFactura<=@hastaF and codigoIncidencia like @codIn and CUPS like @cups order by codCliente, FechaFactura, NumFactura", db)
                End If
                cm.CommandTimeout = 0
                cm.Parameters.Add("@estado", SqlDbType.NVarChar).Value = estado & "%"
                cm.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = tipo & "%"
                cm.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = codTipo & "%"
                cm.Parameters.Add("@desde", SqlDbType.DateTime).Value = fechaImportacionDesde
                cm.Parameters.Add("@hasta", SqlDbType.DateTime).Value = fechaImportacionHasta
                cm.Parameters.Add("@desdeF", SqlDbType.DateTime).Value = fechaFacturaDesde
                cm.Parameters.Add("@hastaF", SqlDbType.DateTime).Value = fechaFacturaHasta
                cm.Parameters.Add("@codIn", SqlDbType.NVarChar).Value = codIncidencia.ToString
                cm.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                cm.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups & "%"
                da = New SqlClient.SqlDataAdapter(cm)
                dc = New SqlClient.SqlCommandBuilder(da)

            End If

            Dim dt As New DataTable

            da.Fill(dt)


            ' The view table carries the full XML in Fichero, used by the grid button, and a
            ' shortened copy in FicheroMostrar; the export table has neither column.
            Dim dtview As New DataTable

            dtview.Columns.Add(New DataColumn("Nombre Fichero", Type.GetType("System.String")))
            dtview.Columns.Add(New DataColumn("Fecha Importacion", Type.GetType("System.DateTime")))
            dtview.Columns.Add(New DataColumn("Tipo Fichero", Type.GetType("System.String")))
            dtview.Columns.Add(New DataColumn("Codigo Factura", Type.GetType("System.String")))
            dtview.Columns.Add(New DataColumn("FacturaATR", Type.GetType("System.String")))
            dtview.Columns.Add(New DataColumn("Estado", Type.GetType("System.String")))
            dtview.Columns.Add(New DataColumn("CUPS", Type.GetType("System.String")))
            dtview.Columns.Add(New DataColumn("Codigo Cliente", Type.GetType("System.String")))
            dtview.Columns.Add(New DataColumn("Nombre Cliente", Type.GetType("System.String")))
            dtview.Columns.Add(New DataColumn("Direccion", Type.GetType("System.String")))
            dtview.Columns.Add(New DataColumn("Fecha Factura", Type.GetType("System.DateTime")))
            dtview.Columns.Add(New DataColumn("Fichero", Type.GetType("System.String")))
            dtview.Columns.Add(New DataColumn("FicheroMostrar", Type.GetType("System.String")))
            dtview.Columns.Add(New DataColumn("CodigoIncidencia", Type.GetType("System.Int32")))
            dtview.Columns.Add(New DataColumn("TextoIncidencia", Type.GetType("System.String")))
            dtview.Columns.Add(New DataColumn("NumFactura", Type.GetType("System.String")))
            dtview.Columns.Add(New DataColumn("CodEmisora", Type.GetType("System.String")))
            dtview.Columns.Add(New DataColumn("Pseudofactura", Type.GetType("System.String")))

            ' Reset drops the previous rows and columns of the shared export table. Without it,
            ' repeating a filter would re-add columns with existing names, and Columns.Add throws
            ' on duplicates.
            dttexportar.Reset()

            dttexportar.Columns.Add(New DataColumn("Nombre Fichero", Type.GetType("System.String")))
            dttexportar.Columns.Add(New DataColumn("Fecha Importacion", Type.GetType("System.DateTime")))
            dttexportar.Columns.Add(New DataColumn("Tipo Fichero", Type.GetType("System.String")))
            dttexportar.Columns.Add(New DataColumn("Codigo Factura", Type.GetType("System.String")))
            dttexportar.Columns.Add(New DataColumn("FacturaATR", Type.GetType("System.String")))
            dttexportar.Columns.Add(New DataColumn("Estado", Type.GetType("System.String")))
            dttexportar.Columns.Add(New DataColumn("CUPS", Type.GetType("System.String")))
            dttexportar.Columns.Add(New DataColumn("Codigo Cliente", Type.GetType("System.String")))
            dttexportar.Columns.Add(New DataColumn("Nombre Cliente", Type.GetType("System.String")))
            dttexportar.Columns.Add(New DataColumn("Direccion", Type.GetType("System.String")))
            dttexportar.Columns.Add(New DataColumn("Fecha Factura", Type.GetType("System.DateTime")))
            dttexportar.Columns.Add(New DataColumn("CodigoIncidencia", Type.GetType("System.Int32")))
            dttexportar.Columns.Add(New DataColumn("TextoIncidencia", Type.GetType("System.String")))
            dttexportar.Columns.Add(New DataColumn("NumFactura", Type.GetType("System.String")))
            dttexportar.Columns.Add(New DataColumn("CodEmisora", Type.GetType("System.String")))
            dttexportar.Columns.Add(New DataColumn("Pseudofactura", Type.GetType("System.String")))

            ' conta counts the invoice rows copied in this load.
            conta = 0

            For Each row As DataRow In dt.Rows

                ' One client query runs per invoice row. Because it uses inner joins, a client
                ' with no matching DOMICILIOS or Ciudades row returns no rows and gets a blank
                ' name and address.
                Dim cmCliente As New SqlClient.SqlCommand("SELECT  dbo.Abonados.CodAbonado, dbo.abonados.NombreAbonado, dbo.Abonados.CUPS, dbo.DOMICILIOS.nombreCalle, dbo.Abonados.NumDomicilio, dbo.Abonados.extnumerodomici1, dbo.Ciudades.[texto-ciudad] FROM dbo.Abonados INNER JOIN dbo.DOMICILIOS ON dbo.Abonados.empresa = dbo.DOMICILIOS.Empresa AND dbo.Abonados.Ciudad = dbo.DOMICILIOS.Ciudad AND dbo.Abonados.Domicilio = dbo.DOMICILIOS.Codigo INNER JOIN dbo.Ciudades ON dbo.Abonados.empresa = dbo.Ciudades.empresa AND dbo.Abonados.Ciudad = dbo.Ciudades.codigo where abonados.empresa=@empresa and codAbonado=@codAbonado", db)
                cmCliente.Parameters.AddWithValue("@empresa", CodigoEmpresa)
                cmCliente.Parameters.AddWithValue("@codAbonado", row("codCliente"))
                Dim daCliente As New SqlClient.SqlDataAdapter(cmCliente)
                Dim dcCliente As New SqlClient.SqlCommandBuilder(daCliente)
                Dim dtCliente As New DataTable

                daCliente.Fill(dtCliente)


                Dim nuevaFila As DataRow = dtview.NewRow()

                nuevaFila("Nombre Fichero") = row("NombreFichero")
                nuevaFila("Fecha Importacion") = row("FechaImportacion")
                nuevaFila("Tipo Fichero") = row("TipoFichero")
                nuevaFila("Codigo Factura") = row("CodTipoFactura")
                nuevaFila("FacturaATR") = row("NumFactura")
                nuevaFila("Estado") = row("Estado")
                nuevaFila("CUPS") = row("CUPS")
                nuevaFila("Codigo Cliente") = row("CodCliente")

                ' No client row leaves both text columns as empty strings rather than DBNull.
                If dtCliente.Rows.Count = 0 Then
                    nuevaFila("Nombre Cliente") = ""
                    nuevaFila("Direccion") = ""
                Else

                    nuevaFila("Nombre Cliente") = dtCliente.Rows.Item(0).Item("NombreAbonado")
                    ' The address is the street alone or the street plus its extension. For
                    ' example, nombreCalle "Mayor" with extension "3B" gives "Mayor, 3B".
                    If dtCliente.Rows.Item(0).Item("extnumerodomici1").ToString = "" Then
                        nuevaFila("Direccion") = dtCliente.Rows.Item(0).Item("nombreCalle")
                    Else
                        nuevaFila("Direccion") = dtCliente.Rows.Item(0).Item("nombreCalle") & ", " & dtCliente.Rows.Item(0).Item("extnumerodomici1")
                    End If

                End If
                nuevaFila("Fecha Factura") = row("FechaFactura")
                nuevaFila("Fichero") = row("Fichero")
                ' The display copy keeps the first 1000 characters of the XML; Strings.Left
                ' returns shorter text whole.
                nuevaFila("FicheroMostrar") = Strings.Left(row("Fichero").ToString, 1000)
                ' DataTable column lookup ignores case, so "codigoIncidencia" and "PseudoFactura"
                ' reach the columns declared as "CodigoIncidencia" and "Pseudofactura".
                nuevaFila("codigoIncidencia") = row("codigoIncidencia")
                nuevaFila("TextoIncidencia") = row("TextoIncidencia")
                nuevaFila("NumFactura") = row("NumFactura")
                nuevaFila("CodEmisora") = row("CodEmisora")
                nuevaFila("PseudoFactura") = row("PseudoFactura")

                dtview.Rows.Add(nuevaFila)

                ' The export row repeats the view row's values and client lookup, without the two
                ' XML columns.
                Dim nuevaFila2 As DataRow = dttexportar.NewRow()
                nuevaFila2("Nombre Fichero") = row("NombreFichero")
                nuevaFila2("Fecha Importacion") = row("FechaImportacion")
                nuevaFila2("Tipo Fichero") = row("TipoFichero")
                nuevaFila2("Codigo Factura") = row("CodTipoFactura")
                nuevaFila2("FacturaATR") = row("NumFactura")
                nuevaFila2("Estado") = row("Estado")
                nuevaFila2("CUPS") = row("CUPS")
                nuevaFila2("Codigo Cliente") = row("CodCliente")

                If dtCliente.Rows.Count = 0 Then
                    nuevaFila2("Nombre Cliente") = ""
                    nuevaFila2("Direccion") = ""
                Else
                    nuevaFila2("Nombre Cliente") = dtCliente.Rows.Item(0).Item("NombreAbonado")
                    If dtCliente.Rows.Item(0).Item("extnumerodomici1").ToString = "" Then
                        nuevaFila2("Direccion") = dtCliente.Rows.Item(0).Item("nombreCalle")
                    Else
                        nuevaFila2("Direccion") = dtCliente.Rows.Item(0).Item("nombreCalle") & ", " & dtCliente.Rows.Item(0).Item("extnumerodomici1")
                    End If

                End If

                nuevaFila2("Fecha Factura") = row("FechaFactura")
                nuevaFila2("codigoIncidencia") = row("codigoIncidencia")
                nuevaFila2("TextoIncidencia") = row("TextoIncidencia")
                nuevaFila2("NumFactura") = row("NumFactura")
                nuevaFila2("CodEmisora") = row("CodEmisora")
                nuevaFila2("PseudoFactura") = row("PseudoFactura")

                dttexportar.Rows.Add(nuevaFila2)

                conta += 1
            Next

            ' The grid is rebound to the new view table only after every row has been copied.
            gridDatos.SetDataBinding(dtview, "", True)

        Catch ex As Exception
            ' Any failure, whether SQL, conversion or a missing column, stops the load here. Rows
            ' already added to dttexportar stay in it.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' The combo text and incidence code are captured before the worker starts, because CargaGrid
    ''' reads the fields instead of the controls.
    ''' </summary>
    Private Sub btnFiltrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFiltrar.Click

        accion = "Filtrando..."
        lbCargando.Text = accion
        Panel10.Visible = True


        cbTipoFacturaText = cbTipoFactura.Text
        setCodIncidencia()

        ' Buttons are locked before the start. RunWorkerAsync throws if the worker is still busy
        ' with a previous filter.
        bloqueaBotones()
        CargarGridbg.RunWorkerAsync()

    End Sub


    Private Sub btnSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalir.Click
        Me.Close()
    End Sub


    Private Sub rbEnergia_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbEnergia.CheckedChanged

        cbTipoFactura.Items.Clear()
        cbTipoFactura.Items.Add("Todos")
        cbTipoFactura.Items.Add("Normal")
        cbTipoFactura.Items.Add("Pseudofactura")
        cbTipoFactura.Items.Add("Agregada")
        cbTipoFactura.Items.Add("Sin tipo")

        cbTipoFactura.Text = "Todos"

    End Sub

    Private Sub rbVarios_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbVarios.CheckedChanged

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
    ''' With "all types" selected, the combo offers both lists together so any subtype can be
    ''' filtered.
    ''' </summary>
    Private Sub rbTipoTodos_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTipoTodos.CheckedChanged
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
    ''' Bookmark is used as the row index into the bound view table. The full Fichero column is
    ''' parsed, not the truncated display copy, so a long XML still loads whole.
    ''' </summary>
    Private Sub gridDatos_ButtonClick(sender As Object, e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles gridDatos.ButtonClick

        Try
            Dim fila As Integer = gridDatos.Bookmark

            Dim xml As New Xml.XmlDocument
            ' LoadXml throws on text that is not well-formed XML, and the message box below
            ' reports it.
            xml.LoadXml(gridDatos.DataSource.Rows(fila).Item("Fichero"))
            ' The same fixed file name is overwritten on every click, so only the last opened
            ' invoice remains in the temporary folder.
            xml.Save(carpetaTemporal & "\Factura.xml")


            ' Starting a document path opens it with the program associated with .xml files.
            ' Disposing the Process object frees only the handle; the opened program keeps
            ' running.
            Using proceso As New Process
                With proceso
                    .StartInfo.FileName = carpetaTemporal & "\Factura.xml"
                    .Start()
                End With
            End Using

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

End Class
