' Loads invoice rows from FacturasXML into the form's grid, using the filters the user set on the
' form. The method first turns radio buttons, date pickers and text boxes into filter values,
' where "%" means no filter. It then picks one of eight SQL texts, depending on whether only
' incident rows are wanted, whether a client code was typed and whether a billing period is set.
' It fills a DataTable and, for each invoice row, runs a second query for the subscriber's name
' and street. It builds a display table from the results and binds it to gridDatos, and it also
' uses the class-level values db, CodigoEmpresa, PeriodoFacturacion, codIncidencia,
' cbTipoFacturaText and conta.
Imports System.Data.SqlClient
Imports Ionic.Zip
Imports System.Data.OleDb
Imports C1.Win.C1TrueDBGrid
Imports IxveVex.Funciones

Partial Public Class FacturasXml
    Inherits System.Windows.Forms.Form

#Region "Metodos"
    ''' <summary>
    ''' Reloads gridDatos from scratch each time it is called; the grid only changes if every query
    ''' and conversion succeeds.
    ''' </summary>
    Private Sub CargaGrid()

        ' Any failure, such as non-numeric client text or a SQL error, ends up in the Catch, so
        ' the grid keeps its previous contents.
        Try
            Dim estado As String
            ' Radio buttons are checked in order; when none of the first three is checked the
            ' state falls through to "Rechazado". "%" combined with the "%" appended later gives
            ' "%%", which matches any state.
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
            ' Import dates are cut to midnight, so @desde and @hasta compare against the start of
            ' each chosen day.
            Dim desde As Date = tpDesde.Value.Date
            Dim hasta As Date = tpHasta.Value.Date
            ' Invoice dates keep whatever time part the pickers hold.
            Dim desdeF As Date = dtDesde.Value
            Dim hastaF As Date
            ' An empty end-date text box leaves the invoice-date upper bound open;
            ' SqlDateTime.MaxValue is the largest value a SQL datetime parameter accepts, so the
            ' parameter stays in range.
            If txtFechaHasta.Text <> "" Then
                hastaF = dtHasta.Value
            Else
                hastaF = System.Data.SqlTypes.SqlDateTime.MaxValue.Value
            End If

            Dim tipoF As String
            ' "%" means any file type; otherwise the value is matched as a prefix of TipoFichero.
            If rbTipoTodos.Checked = True Then
                tipoF = "%"
            Else
                If rbEnergia.Checked = True Then
                    tipoF = "Energia"
                Else
                    tipoF = "Varios"
                End If
            End If

            Dim tipoTxt As String
            If cbTipoFacturaText = "Todos" Then
                tipoTxt = "%"
            Else
                tipoTxt = cbTipoFacturaText
            End If

            ' An empty CUPS box becomes "%"; typed text is later matched as a prefix.
            Dim cups As String = "%"
            If tbCups.Text <> "" Then cups = tbCups.Text

            Dim codCliente As Integer
            ' The assignment converts the text implicitly, so non-numeric input throws and is
            ' caught below. Zero means no client filter, and so does any negative number, because
            ' the query branch tests codCliente > 0.
            If tbCodigo.Text <> "" Then
                codCliente = tbCodigo.Text
            Else
                codCliente = 0
            End If

            ' cmd has no declared type, so it is an Object and calls on it are late-bound; that is
            ' why the lower-case parameters.add calls also work.
            Dim cmd
            Dim da As SqlDataAdapter
            Dim dt As DataTable
            Dim dcb As SqlCommandBuilder

            ' With the incidents box checked, every query adds codigoIncidencia>0, so only rows
            ' with a positive incident code are returned.
            If cbIncidencias.Checked = True Then
                If codCliente > 0 Then
                    ' A non-empty billing period needs the join with Abonados to reach
                    ' periodoFacturacion. Selecting only Facturasxml.* keeps the same result
                    ' columns as the unjoined query.
                    If PeriodoFacturacion <> "" Then
                        cmd = New SqlCommand("SELECT Facturasxml.* FROM FacturasXML inner join Abonados on Facturasxml.empresa=Abonados.empresa and FacturasXML.CodCliente=Abonados.codabonado where FacturasXML.Empresa=@empresa and FacturasXML.Estado like @estado and FacturasXML.TipoFichero like @tipo and FacturasXML.CodTipoFactura like @codTipo and FacturasXML.FechaImportacion>=@desde and FacturasXML.FechaImportacion<=@hasta and FacturasXML.FechaFactura>=@desdeF and FacturasXML.FechaFactura<=@hastaF and FacturasXML.codigoIncidencia>0 and FacturasXML.codigoIncidencia like @codIn and FacturasXML.CUPS like @cups and FacturasXML.codCliente=@cliente and Abonados.periodoFacturacion=@Periodo order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", db)
                        cmd.Parameters.Add("@cliente", SqlDbType.Int).Value = codCliente
                        cmd.parameters.add("@Periodo", SqlDbType.NVarChar).value = PeriodoFacturacion
                    Else
                        cmd = New SqlCommand("SELECT * FROM FacturasXML where Empresa=@empresa and Estado like @estado and TipoFichero like @tipo and CodTipoFactura like @codTipo and FechaImportacion>=@desde and FechaImportacion<=@hasta and FechaFactura>=@desdeF and FechaFactura<=@hastaF and codigoIncidencia>0 and codigoIncidencia like @codIn and CUPS like @cups and codCliente=@cliente order by codCliente, FechaFactura, NumFactura", db)
                        cmd.Parameters.Add("@cliente", SqlDbType.Int).Value = codCliente
                    End If
                Else
                    If PeriodoFacturacion <> "" Then
                        cmd = New SqlCommand("SELECT Facturasxml.* FROM FacturasXML inner join Abonados on Facturasxml.empresa=Abonados.empresa and FacturasXML.CodCliente=Abonados.codabonado where FacturasXML.Empresa=@empresa and FacturasXML.Estado like @estado and FacturasXML.TipoFichero like @tipo and FacturasXML.CodTipoFactura like @codTipo and FacturasXML.FechaImportacion>=@desde and FacturasXML.FechaImportacion<=@hasta and FechaFactura>=@desdeF and FacturasXML.FechaFactura<=@hastaF and FacturasXML.codigoIncidencia>0 and FacturasXML.codigoIncidencia like @codIn and FacturasXML.CUPS like @cups and Abonados.periodoFacturacion=@Periodo order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", db)
                        cmd.parameters.add("@Periodo", SqlDbType.NVarChar).value = PeriodoFacturacion
                    Else
                        cmd = New SqlCommand("SELECT * FROM FacturasXML where Empresa=@empresa and Estado like @estado and TipoFichero like @tipo and CodTipoFactura like @codTipo and FechaImportacion>=@desde and FechaImportacion<=@hasta and FechaFactura>=@desdeF and FechaFactura<=@hastaF and codigoIncidencia>0 and codigoIncidencia like @codIn and CUPS like @cups order by codCliente, FechaFactura, NumFactura", db)
                    End If
                End If

                ' These parameters are shared by all four queries of this branch. Each text filter
                ' gets a trailing "%", so LIKE does a prefix match; for example estado "Abierto"
                ' becomes "Abierto%".
                cmd.Parameters.Add("@estado", SqlDbType.NVarChar).Value = estado & "%"
                cmd.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = tipoF & "%"
                cmd.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = tipoTxt & "%"
                cmd.Parameters.Add("@desde", SqlDbType.DateTime).Value = desde
                cmd.Parameters.Add("@hasta", SqlDbType.DateTime).Value = hasta
                cmd.Parameters.Add("@desdeF", SqlDbType.DateTime).Value = desdeF
                cmd.Parameters.Add("@hastaF", SqlDbType.DateTime).Value = hastaF
                ' The incident code is matched through its text form, so 3 becomes "3%" and
                ' matches 3, 30, 31 and so on.
                cmd.Parameters.Add("@codIn", SqlDbType.NVarChar).Value = codIncidencia.ToString & "%"
                cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups & "%"

                da = New SqlDataAdapter(cmd)
                dcb = New SqlCommandBuilder(da)
                dt = New DataTable
                ' Fill opens and closes the connection itself when it is closed, and it loads
                ' every matching row into dt.
                da.Fill(dt)
            Else
                ' This branch uses the same four query shapes as the incidents branch, without the
                ' codigoIncidencia>0 condition.
                If codCliente > 0 Then
                    If PeriodoFacturacion <> "" Then
                        cmd = New SqlCommand("SELECT Facturasxml.* FROM FacturasXML inner join Abonados on Facturasxml.empresa=Abonados.empresa and FacturasXML.CodCliente=Abonados.codabonado where FacturasXML.Empresa=@empresa and FacturasXML.Estado like @estado and FacturasXML.TipoFichero like @tipo and FacturasXML.CodTipoFactura like @codTipo and FacturasXML.FechaImportacion>=@desde and FacturasXML.FechaImportacion<=@hasta and FacturasXML.FechaFactura>=@desdeF and FacturasXML.FechaFactura<=@hastaF and FacturasXML.codigoIncidencia like @codIn and FacturasXML.CUPS like @cups and FacturasXML.codCliente=@cliente and Abonados.periodoFacturacion=@Periodo order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", db)
                        cmd.parameters.add("@Periodo", SqlDbType.NVarChar).value = PeriodoFacturacion
                    Else
                        cmd = New SqlCommand("SELECT * FROM FacturasXML where Empresa=@empresa and Estado like @estado and TipoFichero like @tipo and CodTipoFactura like @codTipo and FechaImportacion>=@desde and FechaImportacion<=@hasta and FechaFactura>=@desdeF and FechaFactura<=@hastaF and codigoIncidencia like @codIn and CUPS like @cups and codCliente=@cliente order by codCliente, FechaFactura, NumFactura", db)
                    End If
                    ' Placed after the inner If because both client queries need @cliente.
                    cmd.Parameters.Add("@cliente", SqlDbType.Int).Value = codCliente
                Else
                    If PeriodoFacturacion <> "" Then
                        cmd = New SqlCommand("SELECT Facturasxml.* FROM FacturasXML inner join Abonados on Facturasxml.empresa=Abonados.empresa and FacturasXML.CodCliente=Abonados.codabonado where FacturasXML.Empresa=@empresa and FacturasXML.Estado like @estado and FacturasXML.TipoFichero like @tipo and FacturasXML.CodTipoFactura like @codTipo and FacturasXML.FechaImportacion>=@desde and FacturasXML.FechaImportacion<=@hasta and FacturasXML.FechaFactura>=@desdeF and FacturasXML.FechaFactura<=@hastaF and FacturasXML.codigoIncidencia like @codIn and FacturasXML.CUPS like @cups and Abonados.periodoFacturacion=@Periodo order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", db)
                        cmd.parameters.add("@Periodo", SqlDbType.NVarChar).value = PeriodoFacturacion
                    Else
                        cmd = New SqlCommand("SELECT * FROM FacturasXML where Empresa=@empresa and Estado like @estado and TipoFichero like @tipo and CodTipoFactura like @codTipo and FechaImportacion>=@desde and FechaImportacion<=@hasta and FechaFactura>=@desdeF and FechaFactura<=@hastaF and codigoIncidencia like @codIn and CUPS like @cups order by codCliente, FechaFactura, NumFactura", db)
                    End If
                End If
                ' Every query in this branch uses all of these parameters, so they are added
                ' whichever SQL text was chosen.
                cmd.Parameters.Add("@estado", SqlDbType.NVarChar).Value = estado & "%"
                cmd.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = tipoF & "%"
                cmd.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = tipoTxt & "%"
                cmd.Parameters.Add("@desde", SqlDbType.DateTime).Value = desde
                cmd.Parameters.Add("@hasta", SqlDbType.DateTime).Value = hasta
                cmd.Parameters.Add("@desdeF", SqlDbType.DateTime).Value = desdeF
                cmd.Parameters.Add("@hastaF", SqlDbType.DateTime).Value = hastaF
                cmd.Parameters.Add("@codIn", SqlDbType.NVarChar).Value = codIncidencia.ToString & "%"
                cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups & "%"

                da = New SqlDataAdapter(cmd)
                dcb = New SqlCommandBuilder(da)
                dt = New DataTable
                da.Fill(dt)
            End If


            'Metemos la Direccion y el domicilio del ABONADO
            Dim Tabla As New DataTable
            ' These column names become the grid's headers. Later code reads the rows by these
            ' names, so renaming a column here means changing the matching lin(...) assignments
            ' too.
            Tabla.Columns.Add(New System.Data.DataColumn("Nombre Fichero", GetType(System.String)))
            Tabla.Columns.Add(New System.Data.DataColumn("Fecha Importacion", GetType(System.DateTime)))
            Tabla.Columns.Add(New System.Data.DataColumn("Tipo Fichero", GetType(System.String)))
            Tabla.Columns.Add(New System.Data.DataColumn("Codigo Factura", GetType(System.String)))
            Tabla.Columns.Add(New System.Data.DataColumn("Estado", GetType(System.String)))
            Tabla.Columns.Add(New System.Data.DataColumn("CUPS", GetType(System.String)))
            Tabla.Columns.Add(New System.Data.DataColumn("Codigo Cliente", GetType(System.String)))
            Tabla.Columns.Add(New System.Data.DataColumn("Nombre Cliente", GetType(System.String)))
            Tabla.Columns.Add(New System.Data.DataColumn("Direccion", GetType(System.String)))
            Tabla.Columns.Add(New System.Data.DataColumn("Fecha Factura", GetType(System.DateTime)))
            Tabla.Columns.Add(New System.Data.DataColumn("Fichero", GetType(System.String)))
            Tabla.Columns.Add(New System.Data.DataColumn("CodigoIncidencia", GetType(System.Int32)))
            Tabla.Columns.Add(New System.Data.DataColumn("TextoIncidencia", GetType(System.String)))

            ' conta ends up holding the number of rows added to Tabla and stays visible to the
            ' rest of the class after the loop.
            conta = 0
            For Each row As DataRow In dt.Rows
                ' Runs one query per invoice row. Because the joins are inner joins, a subscriber
                ' comes back only if its street and city rows also exist for the same company.
                Dim cmd2 As New SqlCommand("SELECT  dbo.Abonados.CodAbonado, dbo.abonados.NombreAbonado, dbo.Abonados.CUPS, dbo.DOMICILIOS.nombreCalle, dbo.Abonados.NumDomicilio, dbo.Abonados.extnumerodomici1, dbo.Ciudades.[texto-ciudad] FROM dbo.Abonados INNER JOIN dbo.DOMICILIOS ON dbo.Abonados.empresa = dbo.DOMICILIOS.Empresa AND dbo.Abonados.Ciudad = dbo.DOMICILIOS.Ciudad AND dbo.Abonados.Domicilio = dbo.DOMICILIOS.Codigo INNER JOIN dbo.Ciudades ON dbo.Abonados.empresa = dbo.Ciudades.empresa AND dbo.Abonados.Ciudad = dbo.Ciudades.codigo where abonados.empresa=@empresa and codAbonado=@cliente", db)
                cmd2.Parameters.AddWithValue("@empresa", CodigoEmpresa)
                ' DataRow column lookup ignores case, so "codCliente" reads the CodCliente column.
                cmd2.Parameters.AddWithValue("@cliente", row("codCliente"))
                Dim da2 As New SqlDataAdapter(cmd2)
                Dim dcb2 As New SqlCommandBuilder(da2)
                Dim dt2 As New DataTable
                da2.Fill(dt2)

                Dim lin As DataRow = Tabla.NewRow()

                lin("Nombre Fichero") = row("NombreFichero")
                lin("Fecha Importacion") = row("FechaImportacion")
                lin("Tipo Fichero") = row("TipoFichero")
                lin("Codigo Factura") = row("CodTipoFactura")
                lin("Estado") = row("Estado")
                lin("CUPS") = row("CUPS")
                lin("Codigo Cliente") = row("CodCliente")
                ' When no subscriber row comes back, the name and address stay empty strings
                ' rather than DBNull, and the invoice row is still shown.
                If dt2.Rows.Count = 0 Then
                    lin("Nombre Cliente") = ""
                    lin("Direccion") = ""
                Else
                    lin("Nombre Cliente") = dt2.Rows(0)("NombreAbonado")
                    ' The extension is added only when present; for example street "Mayor" with
                    ' extension "B" gives "Mayor, B", and without an extension it gives just
                    ' "Mayor". Only the first returned row is used.
                    If dt2.Rows(0)("extnumerodomici1").ToString = "" Then
                        lin("Direccion") = dt2.Rows(0)("nombreCalle")
                    Else
                        lin("Direccion") = dt2.Rows(0)("nombreCalle") & ", " & dt2.Rows(0)("extnumerodomici1")
                    End If
                End If
                lin("Fecha Factura") = row("FechaFactura")
                lin("Fichero") = row("Fichero")
                ' Column lookup ignores case, so this fills the CodigoIncidencia column defined
                ' above.
                lin("codigoIncidencia") = row("codigoIncidencia")
                lin("TextoIncidencia") = row("TextoIncidencia")

                Tabla.Rows.Add(lin)

                conta += 1

            Next
            ' Tabla is bound with an empty data member; the third argument asks the grid to keep
            ' its current column layout instead of rebuilding it from the table.
            gridDatos.SetDataBinding(Tabla, "", True)
        Catch ex As Exception
            ' The exception message is shown to the user, and no rows are bound for this call.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
#End Region

End Class
