Imports C1.Win.C1TrueDBGrid
Imports System.Data.SqlClient

Partial Public Class FacturasXmlV3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the invoice list from the filter controls. It runs one query over FacturasXML, then
    ''' looks up each row's customer name and address, and binds the resulting display table to the
    ''' grid.
    ''' </summary>
    Private Sub CargaGrid()
        ' Everything from reading the filter controls to rebinding the grid runs inside this Try.
        ' A bad code, a failed query or a failed column conversion therefore jumps straight to the
        ' Catch at the end, and the grid is not rebound.
        Try
            ' Every path below assigns estado, so it always holds one of four values by the time
            ' @estado is built. Those values become the patterns "%%", "Abierto%", "Procesado%"
            ' and "Rechazado%".
            Dim estado As String
            If rbTodos.Checked Then
                ' "%" gets another "%" appended when @estado is set, and "%%" matches any non-null
                ' value. The named states become prefix matches, for example "Abierto" becomes
                ' "Abierto%".
                estado = "%"
            Else
                ' The buttons are tested in order and the last Else takes whatever remains. If
                ' neither rbAbierto nor rbCerrado is checked, the filter becomes "Rechazado", even
                ' when no state button is checked at all.
                If rbAbierto.Checked Then
                    estado = "Abierto"
                ElseIf rbCerrado.Checked Then
                    ' rbCerrado selects rows whose Estado text begins with "Procesado". This state
                    ' filter only reads the Estado column and has nothing to do with the Cerrado
                    ' column used by the closing filter.
                    estado = "Procesado"
                Else
                    estado = "Rechazado"
                End If
            End If
            ' cierre is compared with isnull(Cerrado,'N') in the queries, so the only values ever
            ' put in it are the single letters "N" and "S".
            Dim cierre As String
            ' When every closing state is shown, cierre stays unassigned and @Cierre is never
            ' added. Only the query texts used when rbCierreTodos is not checked reference
            ' @Cierre, so both must stay in step.
            If rbCierreTodos.Checked Then

            Else
                If rbCierreAbiertos.Checked Then
                    ' "N" also matches invoices with no row in ControlClientesDFacturas, because
                    ' the queries compare isnull(Cerrado,'N'). "S" only matches rows that are
                    ' marked closed.
                    cierre = "N"
                Else
                    cierre = "S"
                End If
            End If
            ' Only the date part is kept for the import range. The upper bound uses <=, so it
            ' covers rows stamped up to midnight at the start of the Hasta day.
            Dim dD As Date = tpDesde.Value.Date
            ' Both import bounds sit at midnight. With Desde on 1 March and Hasta on 5 March, a
            ' row imported at 00:00 on 5 March is included, while one imported at 09:00 the same
            ' day falls outside.
            Dim dH As Date = tpHasta.Value.Date
            ' Unlike the import range, the invoice-date bounds keep the picker's time of day.
            Dim dD2 As Date = dtDesde.Value
            ' Exactly one of the two branches below fills dH2. Each query compares FechaFactura
            ' with <=, so whichever value is chosen is an inclusive upper bound.
            Dim dH2 As Date
            ' An empty txtFechaHasta means no upper limit on the invoice date, so the largest SQL
            ' datetime value is used as the bound.
            If txtFechaHasta.Text <> "" Then
                ' The choice rests on the text box, not on the picker. Whenever txtFechaHasta has
                ' any text, dtHasta's full value, including its time of day, becomes the bound.
                dH2 = dtHasta.Value
            Else
                ' SqlDateTime.MaxValue is the latest moment SQL Server's datetime type can store,
                ' 31 December 9999 at 23:59:59.997. No stored invoice date can lie above it, so
                ' this bound excludes nothing.
                dH2 = System.Data.SqlTypes.SqlDateTime.MaxValue.Value
            End If

            ' tipo is matched against TipoFichero with a trailing "%". "%" becomes "%%" and
            ' matches any non-null value, while the named choices become the prefixes "Energia%"
            ' and "Varios%".
            Dim tipo As String

            If rbTipoTodos.Checked Then
                tipo = "%"
            Else
                ' Any state other than rbTipoTodos or rbEnergia, including no button checked,
                ' falls to "Varios".
                If rbEnergia.Checked Then
                    tipo = "Energia"
                Else
                    tipo = "Varios"
                End If
            End If
            Dim CodTipo As String
            If cbTipoFacturaText = "Todos" Then
                CodTipo = "%"
            Else
                CodTipo = cbTipoFacturaText
            End If

            Dim cups As String
            ' Left empty, the filter becomes "%%" and matches any CUPS. Typed text is a prefix
            ' match, so "ABC" matches "ABC%". A % or _ typed by the user also acts as a LIKE
            ' wildcard.
            cups = "%"
            ' The typed text is not trimmed. A leading or trailing space becomes part of the
            ' pattern, so " ABC" only matches CUPS values that start with a space.
            If tbCups.Text <> "" Then
                cups = tbCups.Text
            End If
            Dim codCliente As Integer
            ' CInt throws on non-numeric text. The outer Catch then shows the message and leaves
            ' the grid as it was. Zero or a negative code means no customer filter, because the
            ' branches test codCliente > 0.
            If tbCodigo.Text <> "" Then
                ' Text beyond the Integer range, such as "99999999999", throws an
                ' OverflowException here. That also ends in the Catch, before any query runs.
                codCliente = CInt(tbCodigo.Text)
            Else
                codCliente = 0
            End If
            ' retar starts empty, so when the checkbox is clear the concatenation adds nothing and
            ' the RetardoAutoconsumo column is not filtered at all.
            Dim retar As String = ""
            ' retar is fixed SQL text, not a parameter, and is concatenated straight into the
            ' query. Its leading space keeps it apart from the preceding condition. isnull(...,'')
            ' makes a null RetardoAutoconsumo fail the 'S' test.
            If cbRetardo.Checked Then
                ' This fragment only requires the stored value to be exactly 'S'. Any other value,
                ' including lower-case 's', is filtered out when the box is checked.
                retar = " and isnull(Facturasxml.RetardoAutoconsumo,'')='S'"
            End If
            ' Because cmd is declared As Object, every member call on it is bound at run time,
            ' which needs Option Strict Off. The late binder matches names regardless of case, so
            ' the lower-case parameters.add calls reach the same Parameters.Add as the others.
            Dim cmd As Object
            ' Both top-level branches create and fill dt before the display loop reads it.
            ' Whichever query ran, dt carries at least the FacturasXML columns the loop copies.
            Dim dt As DataTable
            ' Each combination of incidents, customer, period and closing filter picks its own
            ' fixed query text. This gives four query shapes per branch, each with or without the
            ' closing filter. The incidents branch also requires codigoIncidencia>0.
            If cbIncidencias.Checked Then
                ' A positive codCliente selects the variants that add codCliente=@cliente. With
                ' zero, every customer of the company passes this filter.
                If codCliente > 0 Then
                    ' A non-empty PeriodoFacturacion adds an inner join to Abonados. Invoices
                    ' whose customer has no Abonados row for the same empresa then drop out of the
                    ' result, even before the period is compared.
                    If PeriodoFacturacion <> "" Then
                        ' The query choice tests rbCierreTodos directly, just like the later
                        ' decision about adding @Cierre. Both therefore follow the same button
                        ' state for the whole call.
                        If rbCierreTodos.Checked Then
                            ' This variant joins Abonados only to compare the period, and it still
                            ' selects only FacturasXML columns. Its rows therefore have the same
                            ' shape as the variants without the join.
                            cmd = New SqlCommand("SELECT Facturasxml.* FROM FacturasXML " &
                                             "inner join Abonados on Facturasxml.empresa=Abonados.empresa and FacturasXML.CodCliente=Abonados.codabonado " &
                                             "where FacturasXML.Empresa=@empresa and FacturasXML.Estado like @estado and FacturasXML.TipoFichero like @tipo " &
                                             "and FacturasXML.CodTipoFactura like @codTipo " &
                                             "and FacturasXML.FechaImportacion>=@desde and FacturasXML.FechaImportacion<=@hasta " &
                                             "and FacturasXML.FechaFactura>=@desdeF and FacturasXML.FechaFactura<=@hastaF and FacturasXML.codigoIncidencia>0 " &
                                             "and FacturasXML.codigoIncidencia like @codIn and FacturasXML.CUPS like @cups " &
                                             "and FacturasXML.codCliente=@cliente and Abonados.periodoFacturacion=@Periodo " & retar &
                                             " order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", Datos.db)
                        Else
                            ' The left join matches on empresa, FechaImportacion, NombreFichero
                            ' and cups. If several control rows match one invoice, that invoice
                            ' appears once per match. The Cerrado column selected here is not
                            ' copied into the display table.
                            cmd = New SqlCommand("SELECT Facturasxml.*,ControlClientesDFacturas.Cerrado FROM FacturasXML " &
                                             "inner join Abonados on Facturasxml.empresa=Abonados.empresa and FacturasXML.CodCliente=Abonados.codabonado " &
                                             "left join ControlClientesDFacturas on FacturasXML.empresa=ControlClientesDFacturas.empresa and FacturasXML.FEchaimportacion=ControlClientesDFActuras.FechaImportacion " &
                                             "and FacturasXML.NombreFichero=ControlClientesDFacturas.NombreFichero and FacturasXML.cups=ControlClientesDFacturas.cups " &
                                             "where FacturasXML.Empresa=@empresa and FacturasXML.Estado like @estado and FacturasXML.TipoFichero like @tipo " &
                                             "and FacturasXML.CodTipoFactura like @codTipo and FacturasXML.FechaImportacion>=@desde and FacturasXML.FechaImportacion<=@hasta " &
                                             "and FacturasXML.FechaFactura>=@desdeF and FacturasXML.FechaFactura<=@hastaF and FacturasXML.codigoIncidencia>0 " &
                                             "and FacturasXML.codigoIncidencia like @codIn and FacturasXML.CUPS like @cups " &
                                             "and FacturasXML.codCliente=@cliente and Abonados.periodoFacturacion=@Periodo " & retar &
                                             " and isnull(ControlClientesDFacturas.cerrado,'N')=@Cierre " &
                                             "order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", Datos.db)
                        End If
                        ' @cliente and @Periodo are added only here, because only the texts built
                        ' in this branch reference them.
                        cmd.Parameters.Add("@cliente", SqlDbType.Int).Value = codCliente
                        ' @Periodo is typed NVarChar with no size. SqlClient then takes the
                        ' parameter's length from the value it is given.
                        cmd.parameters.add("@Periodo", SqlDbType.NVarChar).value = PeriodoFacturacion
                    Else
                        ' With no period there is no Abonados join. Here an invoice for the chosen
                        ' customer appears even when that customer has no Abonados row.
                        If rbCierreTodos.Checked Then
                            cmd = New SqlCommand("SELECT FacturasXML.* FROM FacturasXML " &
                                             "where FacturasXML.Empresa=@empresa And FacturasXML.Estado Like @estado And FacturasXML.TipoFichero Like @tipo " &
                                             "And FacturasXML.CodTipoFactura Like @codTipo And FacturasXML.FechaImportacion>=@desde And FacturasXML.FechaImportacion<=@hasta " &
                                             "And FacturasXML.FechaFactura>=@desdeF And FacturasXML.FechaFactura<=@hastaF And FacturasXML.codigoIncidencia>0 " &
                                             "And FacturasXML.codigoIncidencia Like @codIn And FacturasXML.CUPS Like @cups And FacturasXML.codCliente=@cliente " & retar &
                                             "  order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", Datos.db)
                        Else
                            ' In this text the @Cierre condition comes before retar, while some
                            ' variants place it after. Both are plain AND conditions, so the order
                            ' does not change which rows match.
                            cmd = New SqlCommand("SELECT FacturasXML.*,ControlClientesDFacturas.Cerrado FROM FacturasXML " &
                                             "left join ControlClientesDFacturas on FacturasXML.empresa=ControlClientesDFacturas.empresa and FacturasXML.FEchaimportacion=ControlClientesDFActuras.FechaImportacion " &
                                             "and FacturasXML.NombreFichero=ControlClientesDFacturas.NombreFichero and FacturasXML.cups=ControlClientesDFacturas.cups " &
                                             "where FacturasXML.Empresa=@empresa And FacturasXML.Estado Like @estado And FacturasXML.TipoFichero Like @tipo " &
                                             "And FacturasXML.CodTipoFactura Like @codTipo And FacturasXML.FechaImportacion>=@desde And FacturasXML.FechaImportacion<=@hasta " &
                                             "And FacturasXML.FechaFactura>=@desdeF And FacturasXML.FechaFactura<=@hastaF And FacturasXML.codigoIncidencia>0 " &
                                             "And FacturasXML.codigoIncidencia Like @codIn And FacturasXML.CUPS Like @cups And FacturasXML.codCliente=@cliente " &
                                             "and isnull(ControlClientesDFacturas.cerrado,'N')=@Cierre " & retar &
                                             " order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", Datos.db)
                        End If
                        ' This branch adds @cliente but not @Periodo. That matches its two query
                        ' texts, which filter on the customer but not on a period.
                        cmd.Parameters.Add("@cliente", SqlDbType.Int).Value = codCliente
                    End If
                Else
                    ' With no customer code, a non-empty period still adds the Abonados join. The
                    ' period then filters across every customer of the company.
                    If PeriodoFacturacion <> "" Then
                        If rbCierreTodos.Checked Then
                            cmd = New SqlCommand("SELECT Facturasxml.* FROM FacturasXML " &
                                             "inner join Abonados on Facturasxml.empresa=Abonados.empresa And FacturasXML.CodCliente=Abonados.codabonado " &
                                             "where FacturasXML.Empresa=@empresa And FacturasXML.Estado Like @estado And FacturasXML.TipoFichero Like @tipo " &
                                             "And FacturasXML.CodTipoFactura Like @codTipo And FacturasXML.FechaImportacion>=@desde And FacturasXML.FechaImportacion<=@hasta " &
                                             "And FechaFactura>=@desdeF And FacturasXML.FechaFactura<=@hastaF And FacturasXML.codigoIncidencia>0 " &
                                             "And FacturasXML.codigoIncidencia Like @codIn And FacturasXML.CUPS Like @cups And Abonados.periodoFacturacion=@Periodo " & retar &
                                             "  order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", Datos.db)
                        Else
                            cmd = New SqlCommand("SELECT Facturasxml.*,ControlClientesDFacturas.Cerrado FROM FacturasXML " &
                                             "inner join Abonados on Facturasxml.empresa=Abonados.empresa And FacturasXML.CodCliente=Abonados.codabonado " &
                                             "Left join ControlClientesDFacturas On FacturasXML.empresa=ControlClientesDFacturas.empresa And FacturasXML.FEchaimportacion=ControlClientesDFActuras.FechaImportacion " &
                                             "And FacturasXML.NombreFichero=ControlClientesDFacturas.NombreFichero And FacturasXML.cups=ControlClientesDFacturas.cups " &
                                             "where FacturasXML.Empresa=@empresa And FacturasXML.Estado Like @estado And FacturasXML.TipoFichero Like @tipo " &
                                             "And FacturasXML.CodTipoFactura Like @codTipo And FacturasXML.FechaImportacion>=@desde And FacturasXML.FechaImportacion<=@hasta " &
                                             "And FacturasXML.FechaFactura>=@desdeF And FacturasXML.FechaFactura<=@hastaF And FacturasXML.codigoIncidencia>0 " &
                                             "And FacturasXML.codigoIncidencia Like @codIn And FacturasXML.CUPS Like @cups And Abonados.periodoFacturacion=@Periodo " & retar &
                                             " And isnull(ControlClientesDFacturas.cerrado,'N')=@Cierre " &
                                             "order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", Datos.db)
                        End If
                        ' Only @Periodo is added here, because these two texts compare the period
                        ' but have no codCliente condition.
                        cmd.parameters.add("@Periodo", SqlDbType.NVarChar).value = PeriodoFacturacion
                    Else
                        If rbCierreTodos.Checked Then
                            ' This variant reads FacturasXML alone, so its column names need no
                            ' table prefix.
                            cmd = New SqlCommand("SELECT * FROM FacturasXML " &
                                             "where Empresa=@empresa And Estado Like @estado And TipoFichero Like @tipo " &
                                             "And CodTipoFactura Like @codTipo And FechaImportacion>=@desde And FechaImportacion<=@hasta " &
                                             "And FechaFactura>=@desdeF And FechaFactura<=@hastaF And codigoIncidencia>0 " &
                                             "And codigoIncidencia Like @codIn And CUPS Like @cups " & retar &
                                             " order by codCliente, FechaFactura, NumFactura", Datos.db)
                        Else
                            cmd = New SqlCommand("SELECT FacturasXML.*,ControlClientesDFacturas.Cerrado FROM FacturasXML " &
                                             "left join ControlClientesDFacturas on FacturasXML.empresa=ControlClientesDFacturas.empresa and FacturasXML.FEchaimportacion=ControlClientesDFActuras.FechaImportacion " &
                                             "and FacturasXML.NombreFichero=ControlClientesDFacturas.NombreFichero and FacturasXML.cups=ControlClientesDFacturas.cups " &
                                             "where FacturasXML.Empresa=@empresa And FacturasXML.Estado Like @estado And FacturasXML.TipoFichero Like @tipo " &
                                             "And FacturasXML.CodTipoFactura Like @codTipo And FacturasXML.FechaImportacion>=@desde And FacturasXML.FechaImportacion<=@hasta " &
                                             "And FacturasXML.FechaFactura>=@desdeF And FacturasXML.FechaFactura<=@hastaF And FacturasXML.codigoIncidencia>0 " &
                                             "And FacturasXML.codigoIncidencia Like @codIn And FacturasXML.CUPS Like @cups And isnull(ControlClientesDFacturas.cerrado,'N')=@Cierre " &
                                             retar &
                                             " order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", Datos.db)
                        End If
                    End If
                End If
                ' The parameters shared by all incident variants are added once the query text is
                ' chosen. Every variant must keep these exact names. The trailing "%" turns each
                ' text filter into a prefix LIKE match.
                cmd.Parameters.Add("@estado", SqlDbType.NVarChar).Value = estado & "%"
                ' Each of these patterns gets its own trailing "%". A value that already ends in
                ' "%", such as the "%" for all types, becomes "%%", which LIKE treats the same as
                ' "%".
                cmd.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = tipo & "%"
                cmd.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = CodTipo & "%"
                ' @desde and @hasta receive the midnight-truncated import dates. @desdeF and
                ' @hastaF receive the invoice dates, which keep their time of day.
                cmd.Parameters.Add("@desde", SqlDbType.DateTime).Value = dD
                cmd.Parameters.Add("@hasta", SqlDbType.DateTime).Value = dH
                cmd.Parameters.Add("@desdeF", SqlDbType.DateTime).Value = dD2
                cmd.Parameters.Add("@hastaF", SqlDbType.DateTime).Value = dH2
                ' The text of codIncidencia is matched as a prefix of the incident code.
                cmd.Parameters.Add("@codIn", SqlDbType.NVarChar).Value = codIncidencia.ToString & "%"
                ' CodigoEmpresa limits every variant to a single company. The lookup for names
                ' inside the loop uses the same value.
                cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups & "%"
                ' @Cierre must be added exactly when the chosen query contains the
                ' isnull(...)=@Cierre condition.
                If rbCierreTodos.Checked Then
                Else
                    ' cierre is read only in this Else. The same rbCierreTodos test assigned it
                    ' earlier, so here it is always "N" or "S".
                    cmd.Parameters.Add("@Cierre", SqlDbType.NVarChar).Value = cierre
                End If

                Dim da As New SqlDataAdapter(cmd)
                Dim cb As New SqlCommandBuilder(da)
                ' A new DataTable is filled on every load, so rows from an earlier search never
                ' mix with this one.
                dt = New DataTable
                ' Fill runs the chosen SELECT and adds one DataRow per result row. It opens the
                ' command's connection if that connection is closed and restores its state
                ' afterwards.
                da.Fill(dt)
            Else
                ' These four shapes mirror the incidents branch but drop codigoIncidencia>0.
                ' Invoices with a zero or negative code appear here, as long as they match the
                ' @codIn pattern.
                If codCliente > 0 Then
                    If PeriodoFacturacion <> "" Then
                        If rbCierreTodos.Checked Then
                            cmd = New SqlCommand("SELECT Facturasxml.* FROM FacturasXML " &
                                             "inner join Abonados on Facturasxml.empresa=Abonados.empresa And FacturasXML.CodCliente=Abonados.codabonado " &
                                             "where FacturasXML.Empresa=@empresa And FacturasXML.Estado Like @estado And FacturasXML.TipoFichero Like @tipo " &
                                             "And FacturasXML.CodTipoFactura Like @codTipo And FacturasXML.FechaImportacion>=@desde And FacturasXML.FechaImportacion<=@hasta " &
                                             "And FacturasXML.FechaFactura>=@desdeF And FacturasXML.FechaFactura<=@hastaF And FacturasXML.codigoIncidencia Like @codIn " &
                                             "And FacturasXML.CUPS Like @cups And FacturasXML.codCliente=@cliente And Abonados.periodoFacturacion=@Periodo " & retar &
                                             " order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", Datos.db)
                        Else
                            cmd = New SqlCommand("SELECT Facturasxml.*,ControlClientesDFacturas.Cerrado FROM FacturasXML " &
                                             "inner join Abonados on Facturasxml.empresa=Abonados.empresa And FacturasXML.CodCliente=Abonados.codabonado " &
                                             "left join ControlClientesDFacturas on FacturasXML.empresa=ControlClientesDFacturas.empresa and FacturasXML.FEchaimportacion=ControlClientesDFActuras.FechaImportacion " &
                                             "and FacturasXML.NombreFichero=ControlClientesDFacturas.NombreFichero and FacturasXML.cups=ControlClientesDFacturas.cups " &
                                             "where FacturasXML.Empresa=@empresa And FacturasXML.Estado Like @estado And FacturasXML.TipoFichero Like @tipo " &
                                             "And FacturasXML.CodTipoFactura Like @codTipo And FacturasXML.FechaImportacion>=@desde And FacturasXML.FechaImportacion<=@hasta " &
                                             "And FacturasXML.FechaFactura>=@desdeF And FacturasXML.FechaFactura<=@hastaF And FacturasXML.codigoIncidencia Like @codIn " &
                                             "And FacturasXML.CUPS Like @cups And FacturasXML.codCliente=@cliente And Abonados.periodoFacturacion=@Periodo " &
                                             "And isnull(ControlClientesDFacturas.cerrado,'N')=@Cierre " & retar &
                                             " order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", Datos.db)
                        End If
                        cmd.parameters.add("@Periodo", SqlDbType.NVarChar).value = PeriodoFacturacion
                    Else
                        If rbCierreTodos.Checked Then
                            cmd = New SqlCommand("SELECT * FROM FacturasXML " &
                                             "where Empresa=@empresa And Estado Like @estado And TipoFichero Like @tipo " &
                                             "And CodTipoFactura Like @codTipo And FechaImportacion>=@desde And FechaImportacion<=@hasta " &
                                             "And FechaFactura>=@desdeF And FechaFactura<=@hastaF And codigoIncidencia Like @codIn " &
                                             "And CUPS Like @cups And codCliente=@cliente " & retar &
                                             " order by codCliente, FechaFactura, NumFactura", Datos.db)
                        Else
                            cmd = New SqlCommand("SELECT FacturasXML.*,ControlClientesDFacturas.Cerrado FROM FacturasXML " &
                                             "left join ControlClientesDFacturas on FacturasXML.empresa=ControlClientesDFacturas.empresa and FacturasXML.FEchaimportacion=ControlClientesDFActuras.FechaImportacion " &
                                             "and FacturasXML.NombreFichero=ControlClientesDFacturas.NombreFichero and FacturasXML.cups=ControlClientesDFacturas.cups " &
                                             "where Facturasxml.Empresa=@empresa And FacturasXML.Estado Like @estado And FacturasXML.TipoFichero Like @tipo " &
                                             "And FacturasXML.CodTipoFactura Like @codTipo And FacturasXML.FechaImportacion>=@desde And FacturasXML.FechaImportacion<=@hasta " &
                                             "And FacturasXML.FechaFactura>=@desdeF And FacturasXML.FechaFactura<=@hastaF And FacturasXML.codigoIncidencia Like @codIn " &
                                             "And FacturasXML.CUPS Like @cups And FacturasXML.codCliente=@cliente And isnull(ControlClientesDFacturas.cerrado,'N')=@Cierre " &
                                             retar &
                                             " order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", Datos.db)
                        End If
                    End If
                    ' In this branch @cliente is added once, after both period variants, because
                    ' each of the two texts it can pick references @cliente.
                    cmd.Parameters.Add("@cliente", SqlDbType.Int).Value = codCliente
                Else
                    ' With neither a customer nor a period, no Abonados join is used unless a
                    ' period is set. The next If picks the join variants only when
                    ' PeriodoFacturacion has text.
                    If PeriodoFacturacion <> "" Then
                        If rbCierreTodos.Checked Then
                            cmd = New SqlCommand("SELECT Facturasxml.* FROM FacturasXML " &
                                             "inner join Abonados on Facturasxml.empresa=Abonados.empresa And FacturasXML.CodCliente=Abonados.codabonado " &
                                             "where FacturasXML.Empresa=@empresa And FacturasXML.Estado Like @estado And FacturasXML.TipoFichero Like @tipo " &
                                             "And FacturasXML.CodTipoFactura Like @codTipo And FacturasXML.FechaImportacion>=@desde And FacturasXML.FechaImportacion<=@hasta " &
                                             "And FacturasXML.FechaFactura>=@desdeF And FacturasXML.FechaFactura<=@hastaF And FacturasXML.codigoIncidencia Like @codIn " &
                                             "And FacturasXML.CUPS Like @cups And Abonados.periodoFacturacion=@Periodo " & retar &
                                             " order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", Datos.db)
                        Else
                            cmd = New SqlCommand("SELECT Facturasxml.*,ControlClientesDFacturas.Cerrado FROM FacturasXML " &
                                             "inner join Abonados on Facturasxml.empresa=Abonados.empresa And FacturasXML.CodCliente=Abonados.codabonado " &
                                             "left join ControlClientesDFacturas on FacturasXML.empresa=ControlClientesDFacturas.empresa and FacturasXML.FEchaimportacion=ControlClientesDFActuras.FechaImportacion " &
                                             "and FacturasXML.NombreFichero=ControlClientesDFacturas.NombreFichero and FacturasXML.cups=ControlClientesDFacturas.cups " &
                                             "where FacturasXML.Empresa=@empresa And FacturasXML.Estado Like @estado And FacturasXML.TipoFichero Like @tipo " &
                                             "And FacturasXML.CodTipoFactura Like @codTipo And FacturasXML.FechaImportacion>=@desde And FacturasXML.FechaImportacion<=@hasta " &
                                             "And FacturasXML.FechaFactura>=@desdeF And FacturasXML.FechaFactura<=@hastaF And FacturasXML.codigoIncidencia Like @codIn " &
                                             "And FacturasXML.CUPS Like @cups And Abonados.periodoFacturacion=@Periodo " &
                                             "And isnull(ControlClientesDFacturas.cerrado,'N')=@Cierre " & retar &
                                             " order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", Datos.db)
                        End If
                        cmd.parameters.add("@Periodo", SqlDbType.NVarChar).value = PeriodoFacturacion
                    Else
                        If rbCierreTodos.Checked Then
                            ' This is the widest query. With no customer, period, closing or
                            ' incident filter, it returns every invoice of the company that
                            ' matches the remaining patterns and date ranges.
                            cmd = New SqlCommand("SELECT * FROM FacturasXML " &
                                             "where Empresa=@empresa And Estado Like @estado And TipoFichero Like @tipo " &
                                             "And CodTipoFactura Like @codTipo And FechaImportacion>=@desde And FechaImportacion<=@hasta " &
                                             "And FechaFactura>=@desdeF And FechaFactura<=@hastaF And codigoIncidencia Like @codIn " &
                                             "And CUPS Like @cups " & retar &
                                             " order by codCliente, FechaFactura, NumFactura", Datos.db)
                        Else
                            cmd = New SqlCommand("SELECT FacturasXML.*,ControlClientesDFacturas.Cerrado FROM FacturasXML " &
                                             "left join ControlClientesDFacturas on FacturasXML.empresa=ControlClientesDFacturas.empresa and FacturasXML.FEchaimportacion=ControlClientesDFActuras.FechaImportacion " &
                                             "and FacturasXML.NombreFichero=ControlClientesDFacturas.NombreFichero and FacturasXML.cups=ControlClientesDFacturas.cups " &
                                             "where Facturasxml.Empresa=@empresa And Facturasxml.Estado Like @estado And Facturasxml.TipoFichero Like @tipo " &
                                             "And Facturasxml.CodTipoFactura Like @codTipo And Facturasxml.FechaImportacion>=@desde And Facturasxml.FechaImportacion<=@hasta " &
                                             "And Facturasxml.FechaFactura>=@desdeF And Facturasxml.FechaFactura<=@hastaF And Facturasxml.codigoIncidencia Like @codIn " &
                                             "And Facturasxml.CUPS Like @cups And isnull(ControlClientesDFacturas.cerrado,'N')=@Cierre " & retar &
                                             " order by Facturasxml.codCliente, Facturasxml.FechaFactura, Facturasxml.NumFactura", Datos.db)
                        End If
                    End If
                End If
                ' These parameters use the same names and values as in the incidents branch. Any
                ' query text added to either branch must use exactly these placeholder names.
                cmd.Parameters.Add("@estado", SqlDbType.NVarChar).Value = estado & "%"
                cmd.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = tipo & "%"
                cmd.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = CodTipo & "%"
                cmd.Parameters.Add("@desde", SqlDbType.DateTime).Value = dD
                cmd.Parameters.Add("@hasta", SqlDbType.DateTime).Value = dH
                cmd.Parameters.Add("@desdeF", SqlDbType.DateTime).Value = dD2
                cmd.Parameters.Add("@hastaF", SqlDbType.DateTime).Value = dH2
                cmd.Parameters.Add("@codIn", SqlDbType.NVarChar).Value = codIncidencia.ToString & "%"
                cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups & "%"
                If rbCierreTodos.Checked Then
                Else
                    cmd.Parameters.Add("@Cierre", SqlDbType.NVarChar).Value = cierre
                End If
                ' A timeout of 0 lets this command run with no time limit. The incidents branch
                ' above keeps the default command timeout.
                cmd.CommandTimeout = 0
                Dim da As New SqlDataAdapter(cmd)
                Dim cb As New SqlCommandBuilder(da)
                dt = New DataTable
                ' As above, Fill adds the result rows to the new dt, which the display loop then
                ' walks in the query's order of customer, invoice date and invoice number.
                da.Fill(dt)
            End If
            ' These column names are the grid's headers, and the drr(...) assignments below must
            ' match them. Name lookup in a DataTable ignores case, so drr("codigoIncidencia")
            ' still fills the "CodigoIncidencia" column.
            Dim dt2 As New DataTable
            ' The display table is rebuilt on every load. Its typed columns keep dates as DateTime
            ' and the incident code as Int32, so the grid receives those values with their types.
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
            ' Values copied into this Int32 column must convert to an integer or be null. A value
            ' that cannot convert throws during the assignment and ends the whole load.
            dt2.Columns.Add(New DataColumn("CodigoIncidencia", Type.GetType("System.Int32")))
            dt2.Columns.Add(New DataColumn("TextoIncidencia", Type.GetType("System.String")))
            ' FicheroMostrar holds the shortened copy of Fichero that the grid displays, while
            ' Fichero keeps the full text.
            dt2.Columns.Add(New DataColumn("FicheroMostrar", Type.GetType("System.String")))
            dt2.Columns.Add(New DataColumn("CodEmisora", Type.GetType("System.String")))
            dt2.Columns.Add(New DataColumn("RetardoAutoconsumo", Type.GetType("System.String")))
            ' conta restarts at zero and the loop adds one for each row appended. After the loop
            ' it equals the number of rows in dt2.
            conta = 0

            ' One extra lookup query runs per invoice row to fetch the customer name and address.
            ' The total time therefore grows with the number of invoices listed.
            For Each r As DataRow In dt.Rows

                ' The lookup depends only on the company and the customer code. Its result is not
                ' reused, so 500 invoices for 3 customers still issue 500 separate queries.
                Dim cmd2 As New SqlCommand("SELECT  dbo.Abonados.CodAbonado, dbo.abonados.NombreAbonado, dbo.Abonados.CUPS, dbo.DOMICILIOS.nombreCalle, " &
                                           "dbo.Abonados.NumDomicilio, dbo.Abonados.extnumerodomici1, dbo.Ciudades.[texto-ciudad] " &
                                           "FROM dbo.Abonados INNER JOIN dbo.DOMICILIOS ON dbo.Abonados.empresa = dbo.DOMICILIOS.Empresa And dbo.Abonados.Ciudad = dbo.DOMICILIOS.Ciudad And " &
                                           "dbo.Abonados.Domicilio = dbo.DOMICILIOS.Codigo INNER JOIN dbo.Ciudades ON dbo.Abonados.empresa = dbo.Ciudades.empresa And dbo.Abonados.Ciudad = dbo.Ciudades.codigo " &
                                           "where abonados.empresa=@empresa and codAbonado=@codAbonado", Datos.db)
                ' AddWithValue takes the SQL type from the .NET value. @empresa follows
                ' CodigoEmpresa's type, and @codAbonado follows the type of the codCliente column
                ' returned by the invoice query.
                cmd2.Parameters.AddWithValue("@empresa", CodigoEmpresa)
                ' Column lookup ignores case, so "codCliente" reads the CodCliente column. If that
                ' value is null, the parameter is NULL, "=" matches no row, and the name and
                ' address are left blank below.
                cmd2.Parameters.AddWithValue("@codAbonado", r.Item("codCliente"))
                Dim da2 As New SqlDataAdapter(cmd2)
                Dim cb2 As New SqlCommandBuilder(da2)
                Dim dt3 As New DataTable
                da2.Fill(dt3)


                ' NewRow gives a detached row with dt2's columns. It only becomes part of the
                ' table at Rows.Add, after all of its cells are set.
                Dim drr As DataRow = dt2.NewRow
                drr("Nombre Fichero") = r.Item("NombreFichero")
                drr("Fecha Importacion") = r.Item("FechaImportacion")
                drr("Tipo Fichero") = r.Item("TipoFichero")
                ' The headers and the source columns differ here. "Codigo Factura" shows
                ' CodTipoFactura and "FacturaATR" shows NumFactura, so a change to either side
                ' must keep this mapping.
                drr("Codigo Factura") = r.Item("CodTipoFactura")
                drr("FacturaATR") = r.Item("NumFactura")
                drr("CodEmisora") = r.Item("CodEmisora")
                drr("Estado") = r.Item("Estado")
                drr("CUPS") = r.Item("CUPS")
                ' The customer code goes into a String column, so a value such as 42 is stored as
                ' the text "42".
                drr("Codigo Cliente") = r.Item("CodCliente")
                ' The lookup uses inner joins to DOMICILIOS and Ciudades. A customer missing any
                ' of these rows gets a blank name and address. If several rows come back, only the
                ' first is used.
                If dt3.Rows.Count = 0 Then
                    drr("Nombre Cliente") = ""
                    drr("Direccion") = ""
                Else
                    ' Only the first lookup row supplies the name. If NombreAbonado is null there,
                    ' the null is stored in the cell as it is.
                    drr("Nombre Cliente") = dt3.Rows(0).Item("NombreAbonado")
                    ' A null extension gives "" through ToString, so only the street name is
                    ' shown. For example, "Mayor" with extension "3B" shows "Mayor, 3B".
                    If dt3.Rows(0).Item("extnumerodomici1").ToString = "" Then
                        drr("Direccion") = dt3.Rows(0).Item("nombreCalle")
                    Else
                        drr("Direccion") = dt3.Rows(0).Item("nombreCalle") & ", " & dt3.Rows(0).Item("extnumerodomici1")
                    End If

                End If

                ' FechaFactura goes into a DateTime column, and a null value stays null.
                drr("Fecha Factura") = r.Item("FechaFactura")
                drr("Fichero") = r.Item("Fichero")
                ' ToString turns a null Fichero into "", so the Substring below never receives a
                ' null string.
                Dim fichero As String = r.Item("Fichero").ToString
                ' The grid shows at most the first 1000 characters, and the full text stays in
                ' "Fichero". A 5000-character file shows 1000 characters, and a null Fichero
                ' becomes "".
                drr("FicheroMostrar") = fichero.Substring(0, Math.Min(1000, fichero.Length))
                drr("codigoIncidencia") = r.Item("codigoIncidencia")
                drr("TextoIncidencia") = r.Item("TextoIncidencia")
                drr("RetardoAutoconsumo") = r.Item("RetardoAutoconsumo")
                ' The row is attached only here. A conversion failure in any assignment above
                ' stops the load before a half-filled row reaches dt2.
                dt2.Rows.Add(drr)
                conta += 1
            Next

            ' The grid is rebound only after every row has been built. Any failure above leaves
            ' the previous data on screen.
            gridDatos.SetDataBinding(dt2, "", True)
        Catch ex As Exception
            ' Only the exception's message is shown. The grid keeps whatever it was bound to
            ' before this call, and the load is not retried.
            MessageBox.Show(ex.Message, "Welnerio")

        End Try
    End Sub


End Class
