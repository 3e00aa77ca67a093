' Loads the invoice grid of the FacturasXmlTD form from the FacturasXML table, filtered by the
' form's radio buttons, date pickers, check boxes and text boxes. CargaGrid first turns each
' control into a SQL LIKE pattern or a plain value. It then picks one of sixteen query texts from
' four switches: the incidences check box, whether a client code was typed, whether
' PeriodoFacturacion is set, and whether the close filter is "all". The fetched rows are copied
' into a new table with display column names, and a separate lookup adds each client's name and
' street before the table is bound to gridDatos. It reads the class-level db connection,
' CodigoEmpresa, codIncidencia and PeriodoFacturacion, and resets and counts conta.
#Region "Imports"

Imports System.Data.SqlClient
Imports C1.Win.C1TrueDBGrid
Imports System.Data.OleDb
Imports ClosedXML.Excel
Imports System.Math

#End Region

Partial Public Class FacturasXmlTD
    Inherits System.Windows.Forms.Form

#Region "Declaraciones"

#End Region

#Region "Procedimientos"

    ''' <summary> Procedimiento de carga del grid</summary>
    Private Sub CargaGrid()
        ' Every step sits in one Try, so a bad client code, a failed query or a lookup error all
        ' end in the same message box. The grid is bound only after the whole table has been
        ' built.
        Try
            ' State filter: "all" gives "%", otherwise one of three state words. If none of the
            ' first three buttons is checked, Rechazado is used. A "%" is appended when the
            ' parameter is added, so "all" becomes "%%" and matches any Estado, while Abierto
            ' becomes "Abierto%" and matches any state text starting with that word.
            Dim EstadoAct As String
            If rbTodos.Checked = True Then
                EstadoAct = "%"
            Else
                If rbAbierto.Checked = True Then
                    EstadoAct = "Abierto"
                Else
                    If rbCerrado.Checked = True Then
                        EstadoAct = "Procesado"
                    Else
                        EstadoAct = "Rechazado"
                    End If
                End If
            End If

            ' Cierre is set only when the close filter is not "all". It is read only in the
            ' branches that add @Cierre, and those are exactly the query texts that compare
            ' isnull(ControlClientesDFacturas.cerrado,'N') with it. "N" therefore also selects
            ' invoices that have no control row at all, and "S" selects only rows marked closed.
            Dim Cierre As String
            If rbCierreTodos.Checked = True Then
            Else
                If rbCierreAbiertos.Checked = True Then
                    Cierre = "N"
                Else
                    Cierre = "S"
                End If
            End If
            ' .Date drops the time of day, so both import-date bounds sit at midnight; a picker
            ' showing 10:45 on a day becomes 00:00 of that day. The invoice-date start below keeps
            ' the picker's full value.
            Dim FechaInicio As Date = tpDesde.Value.Date
            Dim FechaFin As Date = tpHasta.Value.Date
            Dim FechaIniFactura As Date = dtDesde.Value
            Dim FechaFinFactura As Date
            ' An empty txtFechaHasta means no upper bound on the invoice date.
            ' SqlDateTime.MaxValue is the largest value a SQL datetime parameter accepts, so every
            ' invoice date passes, whereas a later .NET date would be rejected by the parameter.
            If txtFechaHasta.Text <> "" Then
                FechaFinFactura = dtHasta.Value
            Else
                FechaFinFactura = System.Data.SqlTypes.SqlDateTime.MaxValue.Value
            End If

            ' Type filter works like the state filter: "all" becomes "%%", and Energia or Varios
            ' become prefix patterns on TipoFichero.
            Dim TipoAct As String
            If rbTipoTodos.Checked = True Then
                TipoAct = "%"
            Else
                If rbEnergia.Checked = True Then
                    TipoAct = "Energia"
                Else
                    TipoAct = "Varios"
                End If
            End If

            Dim CodTipoFactura As String
            If cbTipoFacturaText = "Todos" Then
                CodTipoFactura = "%"
            Else
                CodTipoFactura = cbTipoFacturaText
            End If

            ' CUPS is a prefix match. Typing ES0021 gives "ES0021%" at the parameter step and
            ' matches every CUPS starting with it, while an empty box gives "%%".
            Dim cups As String = "%"
            If tbCups.Text <> "" Then
                cups = tbCups.Text
            End If

            ' CInt throws on text that is not a number, such as "12a", and the Catch below reports
            ' it. Zero means no client filter, because only the cliente > 0 branches put
            ' codCliente=@cliente into the query.
            Dim cliente As Integer
            If tbCodigo.Text <> "" Then
                cliente = CInt(tbCodigo.Text)
            Else
                cliente = 0
            End If

            ' Retardo is a fixed SQL fragment concatenated into every query text and holds no user
            ' input. Its isnull makes a NULL RetardoAutoconsumo count as not 'S', so such invoices
            ' drop out when the box is checked.
            Dim Retardo As String = ""
            If cbRetardo.Checked Then
                Retardo = " and isnull(Facturasxml.RetardoAutoconsumo,'')='S'"
            End If
            Dim Da As SqlDataAdapter
            Dim DaC As SqlCommandBuilder
            Dim tablaDatos As DataTable
            ' Consulta is typed Object, so Parameters.Add and the other calls on it are late-bound
            ' and resolved only at run time.
            Dim Consulta As Object
            ' Query choice: incidences on or off, client code given or not, PeriodoFacturacion set
            ' or empty, and close filter "all" or not. Each switch doubles the variants. The
            ' incidences side adds codigoIncidencia>0 to every text, a period adds an inner join
            ' to Abonados on empresa and client code, and a close filter adds the left join to
            ' ControlClientesDFacturas and the @Cierre comparison.
            If cbIncidencias.Checked = True Then
                If cliente > 0 Then
                    If PeriodoFacturacion <> "" Then
                        If rbCierreTodos.Checked = True Then
                            ' Client and period, all close states: the inner join to Abonados
                            ' drops any invoice whose client has no Abonados row for the same
                            ' empresa, and periodoFacturacion must equal @Periodo exactly.
                            Consulta = New SqlCommand("SELECT Facturasxml.* FROM FacturasXML inner join Abonados on Facturasxml.empresa=Abonados.empresa and FacturasXML.CodCliente=Abonados.codabonado where FacturasXML.Empresa=@empresa and FacturasXML.Estado " _
                                                  & "like @estado and FacturasXML.TipoFichero like @tipo and FacturasXML.CodTipoFactura like @codTipo and FacturasXML.FechaImportacion>=@desde and FacturasXML.FechaImportacion<=@hasta " _
                                                  & "and FacturasXML.FechaFactura>=@desdeF and FacturasXML.FechaFactura<=@hastaF and FacturasXML.codigoIncidencia>0 and FacturasXML.codigoIncidencia like @codIn and FacturasXML.CUPS like @cups " _
                                                  & "and FacturasXML.codCliente=@cliente and Abonados.periodoFacturacion=@Periodo " _
                                                  & Retardo & " order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", db)
                        Else
                            ' Same filters plus the close state. The left join matches on empresa,
                            ' import date, file name and CUPS, so invoices without a control row
                            ' stay in the result with a NULL Cerrado, which isnull turns into 'N'.
                            ' The extra Cerrado column is selected but not copied into the grid
                            ' table.
                            Consulta = New SqlCommand("SELECT Facturasxml.*,ControlClientesDFacturas.Cerrado FROM FacturasXML inner join Abonados on Facturasxml.empresa=Abonados.empresa and FacturasXML.CodCliente=Abonados.codabonado " _
                                      & "left join ControlClientesDFacturas on FacturasXML.empresa=ControlClientesDFacturas.empresa and FacturasXML.FEchaimportacion=ControlClientesDFActuras.FechaImportacion and FacturasXML.NombreFichero=ControlClientesDFacturas.NombreFichero and FacturasXML.cups=ControlClientesDFacturas.cups " _
                                      & "where FacturasXML.Empresa=@empresa and FacturasXML.Estado like @estado and FacturasXML.TipoFichero like @tipo and FacturasXML.CodTipoFactura like @codTipo " _
                                      & "and FacturasXML.FechaImportacion>=@desde and FacturasXML.FechaImportacion<=@hasta and FacturasXML.FechaFactura>=@desdeF and FacturasXML.FechaFactura<=@hastaF and FacturasXML.codigoIncidencia>0 and FacturasXML.codigoIncidencia like @codIn " _
                                      & "and FacturasXML.CUPS like @cups and FacturasXML.codCliente=@cliente and Abonados.periodoFacturacion=@Periodo " _
                                      & Retardo & " and isnull(ControlClientesDFacturas.cerrado,'N')=@Cierre" _
                                      & " order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", db)
                        End If

                        ' These two are added here, right after their texts, because SqlClient
                        ' needs a value for every @name the text uses, and @cliente and @Periodo
                        ' appear only in some variants.
                        Consulta.Parameters.Add("@cliente", SqlDbType.Int).Value = cliente
                        Consulta.parameters.add("@Periodo", SqlDbType.NVarChar).value = PeriodoFacturacion
                    Else
                        If rbCierreTodos.Checked = True Then
                            ' Without a period there is no Abonados join, so invoices whose client
                            ' is missing from Abonados still appear in this and the next variant.
                            Consulta = New SqlCommand("SELECT FacturasXML.* FROM FacturasXML where FacturasXML.Empresa=@empresa And FacturasXML.Estado " _
                                        & "Like @estado And FacturasXML.TipoFichero Like @tipo And FacturasXML.CodTipoFactura Like @codTipo And FacturasXML.FechaImportacion>=@desde " _
                                        & "And FacturasXML.FechaImportacion<=@hasta And FacturasXML.FechaFactura>=@desdeF And FacturasXML.FechaFactura<=@hastaF " _
                                        & "And FacturasXML.codigoIncidencia>0 And FacturasXML.codigoIncidencia Like @codIn And FacturasXML.CUPS Like @cups And FacturasXML.codCliente=@cliente " _
                                        & Retardo & " " _
                                        & " order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", db)
                        Else
                            Consulta = New SqlCommand("SELECT FacturasXML.*,ControlClientesDFacturas.Cerrado FROM FacturasXML left join ControlClientesDFacturas on FacturasXML.empresa=ControlClientesDFacturas.empresa and FacturasXML.FEchaimportacion=ControlClientesDFActuras.FechaImportacion and FacturasXML.NombreFichero=ControlClientesDFacturas.NombreFichero and FacturasXML.cups=ControlClientesDFacturas.cups where FacturasXML.Empresa=@empresa And FacturasXML.Estado " _
                                      & "Like @estado And FacturasXML.TipoFichero Like @tipo And FacturasXML.CodTipoFactura Like @codTipo " _
                                      & "And FacturasXML.FechaImportacion>=@desde And FacturasXML.FechaImportacion<=@hasta And FacturasXML.FechaFactura>=@desdeF " _
                                      & "And FacturasXML.FechaFactura<=@hastaF And FacturasXML.codigoIncidencia>0 And FacturasXML.codigoIncidencia Like @codIn And FacturasXML.CUPS Like @cups And FacturasXML.codCliente=@cliente" _
                                      & " and isnull(ControlClientesDFacturas.cerrado,'N')=@Cierre " & Retardo & " order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", db)
                        End If
                        Consulta.Parameters.Add("@cliente", SqlDbType.Int).Value = cliente
                    End If
                Else
                    If PeriodoFacturacion <> "" Then
                        If rbCierreTodos.Checked = True Then
                            ' Period without a client code: every client whose Abonados row has
                            ' the chosen period is included.
                            Consulta = New SqlCommand("SELECT Facturasxml.* FROM FacturasXML inner join Abonados on Facturasxml.empresa=Abonados.empresa And FacturasXML.CodCliente=Abonados.codabonado where FacturasXML.Empresa=@empresa And FacturasXML.Estado Like @estado " _
                                      & "And FacturasXML.TipoFichero Like @tipo And FacturasXML.CodTipoFactura Like @codTipo And FacturasXML.FechaImportacion>=@desde " _
                                      & "And FacturasXML.FechaImportacion<=@hasta And FechaFactura>=@desdeF And FacturasXML.FechaFactura<=@hastaF And FacturasXML.codigoIncidencia>0 And FacturasXML.codigoIncidencia Like @codIn " _
                                      & "And FacturasXML.CUPS Like @cups And Abonados.periodoFacturacion=@Periodo " _
                                      & Retardo & "  order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", db)
                        Else
                            Consulta = New SqlCommand("SELECT Facturasxml.*,ControlClientesDFacturas.Cerrado FROM FacturasXML inner join Abonados on Facturasxml.empresa=Abonados.empresa And FacturasXML.CodCliente=Abonados.codabonado " _
                                                      & "Left join ControlClientesDFacturas On FacturasXML.empresa=ControlClientesDFacturas.empresa And FacturasXML.FEchaimportacion=ControlClientesDFActuras.FechaImportacion " _
                                                      & "And FacturasXML.NombreFichero=ControlClientesDFacturas.NombreFichero And FacturasXML.cups=ControlClientesDFacturas.cups " _
                                                      & "where FacturasXML.Empresa=@empresa And FacturasXML.Estado Like @estado " _
                                                      & "And FacturasXML.TipoFichero Like @tipo And FacturasXML.CodTipoFactura Like @codTipo And FacturasXML.FechaImportacion>=@desde " _
                                                      & "And FacturasXML.FechaImportacion<=@hasta And FacturasXML.FechaFactura>=@desdeF And FacturasXML.FechaFactura<=@hastaF And FacturasXML.codigoIncidencia>0 And FacturasXML.codigoIncidencia Like @codIn " _
                                                      & "And FacturasXML.CUPS Like @cups And Abonados.periodoFacturacion=@Periodo " _
                                                      & Retardo & " And isnull(ControlClientesDFacturas.cerrado,'N')=@Cierre" _
                                                      & " order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", db)
                        End If

                        Consulta.parameters.add("@Periodo", SqlDbType.NVarChar).value = PeriodoFacturacion

                    Else
                        If rbCierreTodos.Checked = True Then
                            ' Simplest variant with a single table, so the column names need no
                            ' table prefix.
                            Consulta = New SqlCommand("SELECT * FROM FacturasXML where Empresa=@empresa And Estado Like @estado " _
                                        & "And TipoFichero Like @tipo And CodTipoFactura Like @codTipo And FechaImportacion>=@desde " _
                                        & "And FechaImportacion<=@hasta And FechaFactura>=@desdeF And FechaFactura<=@hastaF And codigoIncidencia>0 And codigoIncidencia Like @codIn " _
                                        & "And CUPS Like @cups " & Retardo & " order by codCliente, FechaFactura, NumFactura", db)
                        Else
                            Consulta = New SqlCommand("SELECT FacturasXML.*,ControlClientesDFacturas.Cerrado FROM FacturasXML left join ControlClientesDFacturas on FacturasXML.empresa=ControlClientesDFacturas.empresa and FacturasXML.FEchaimportacion=ControlClientesDFActuras.FechaImportacion and FacturasXML.NombreFichero=ControlClientesDFacturas.NombreFichero and FacturasXML.cups=ControlClientesDFacturas.cups where FacturasXML.Empresa=@empresa And FacturasXML.Estado Like @estado And FacturasXML.TipoFichero Like @tipo And FacturasXML.CodTipoFactura Like @codTipo " _
                                      & "And FacturasXML.FechaImportacion>=@desde And FacturasXML.FechaImportacion<=@hasta And FacturasXML.FechaFactura>=@desdeF And FacturasXML.FechaFactura<=@hastaF And FacturasXML.codigoIncidencia>0 And FacturasXML.codigoIncidencia Like @codIn " _
                                      & "And FacturasXML.CUPS Like @cups And isnull(ControlClientesDFacturas.cerrado,'N')=@Cierre " _
                                      & Retardo _
                                      & " order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", db)
                        End If

                    End If
                End If
                ' Parameters that all eight incidence texts share are added once after the branch.
                ' Each pattern gets a trailing "%", turning the base values above into prefix
                ' matches.
                Consulta.Parameters.Add("@estado", SqlDbType.NVarChar).Value = EstadoAct & "%"
                Consulta.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = TipoAct & "%"
                Consulta.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = CodTipoFactura & "%"
                Consulta.Parameters.Add("@desde", SqlDbType.DateTime).Value = FechaInicio
                Consulta.Parameters.Add("@hasta", SqlDbType.DateTime).Value = FechaFin
                Consulta.Parameters.Add("@desdeF", SqlDbType.DateTime).Value = FechaIniFactura
                Consulta.Parameters.Add("@hastaF", SqlDbType.DateTime).Value = FechaFinFactura
                ' The incidence code becomes a prefix on its text form: 12 gives "12%" and matches
                ' codes such as 12, 120 or 1205. On this path it is combined with
                ' codigoIncidencia>0.
                Consulta.Parameters.Add("@codIn", SqlDbType.NVarChar).Value = codIncidencia.ToString & "%"
                Consulta.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                Consulta.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups & "%"
                ' Only the texts built with a close filter contain @Cierre, so the parameter is
                ' added only then and the values stay in step with the query texts.
                If rbCierreTodos.Checked = True Then 'Parametro todos
                Else
                    Consulta.Parameters.Add("@Cierre", SqlDbType.NVarChar).Value = Cierre
                End If
                ' Fill opens db if it is closed and returns it to its prior state afterwards. This
                ' path keeps the command's default timeout of 30 seconds.
                Da = New SqlDataAdapter(Consulta)
                DaC = New SqlCommandBuilder(Da)
                tablaDatos = New DataTable
                Da.Fill(tablaDatos)
            Else
                ' Same four-way choice without the codigoIncidencia>0 condition, so only the
                ' @codIn prefix restricts the incidence code here.
                If cliente > 0 Then
                    If PeriodoFacturacion <> "" Then
                        If rbCierreTodos.Checked = True Then
                            Consulta = New SqlCommand("SELECT Facturasxml.* FROM FacturasXML inner join Abonados on Facturasxml.empresa=Abonados.empresa And FacturasXML.CodCliente=Abonados.codabonado " _
                                                  & "where FacturasXML.Empresa=@empresa And FacturasXML.Estado Like @estado " _
                                                  & "And FacturasXML.TipoFichero Like @tipo And FacturasXML.CodTipoFactura Like @codTipo " _
                                                  & "And FacturasXML.FechaImportacion>=@desde And FacturasXML.FechaImportacion<=@hasta " _
                                                  & "And FacturasXML.FechaFactura>=@desdeF And FacturasXML.FechaFactura<=@hastaF " _
                                                  & "And FacturasXML.codigoIncidencia Like @codIn " _
                                                  & "And FacturasXML.CUPS Like @cups And FacturasXML.codCliente=@cliente And Abonados.periodoFacturacion=@Periodo " _
                                                  & Retardo & " order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", db)
                        Else
                            Consulta = New SqlCommand("SELECT Facturasxml.*,ControlClientesDFacturas.Cerrado FROM FacturasXML inner join Abonados on Facturasxml.empresa=Abonados.empresa And FacturasXML.CodCliente=Abonados.codabonado " _
                                      & "left join ControlClientesDFacturas on FacturasXML.empresa=ControlClientesDFacturas.empresa and FacturasXML.FEchaimportacion=ControlClientesDFActuras.FechaImportacion and FacturasXML.NombreFichero=ControlClientesDFacturas.NombreFichero and FacturasXML.cups=ControlClientesDFacturas.cups " _
                                      & "where FacturasXML.Empresa=@empresa And FacturasXML.Estado Like @estado And FacturasXML.TipoFichero Like @tipo And FacturasXML.CodTipoFactura Like @codTipo " _
                                      & "And FacturasXML.FechaImportacion>=@desde And FacturasXML.FechaImportacion<=@hasta And FacturasXML.FechaFactura>=@desdeF And FacturasXML.FechaFactura<=@hastaF " _
                                      & "And FacturasXML.codigoIncidencia Like @codIn " _
                                      & "And FacturasXML.CUPS Like @cups And FacturasXML.codCliente=@cliente And Abonados.periodoFacturacion=@Periodo " _
                                      & "And isnull(ControlClientesDFacturas.cerrado,'N')=@Cierre " & Retardo _
                                      & " order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", db)
                        End If
                        Consulta.parameters.add("@Periodo", SqlDbType.NVarChar).value = PeriodoFacturacion
                    Else
                        If rbCierreTodos.Checked = True Then
                            Consulta = New SqlCommand("SELECT * FROM FacturasXML " _
                                        & "where Empresa=@empresa And Estado Like @estado " _
                                        & "And TipoFichero Like @tipo And CodTipoFactura Like @codTipo And FechaImportacion>=@desde And FechaImportacion<=@hasta " _
                                        & "And FechaFactura>=@desdeF And FechaFactura<=@hastaF And codigoIncidencia Like @codIn " _
                                        & "And CUPS Like @cups And codCliente=@cliente " _
                                        & Retardo & " order by codCliente, FechaFactura, NumFactura", db)
                        Else
                            Consulta = New SqlCommand("SELECT FacturasXML.*,ControlClientesDFacturas.Cerrado FROM FacturasXML left join ControlClientesDFacturas on FacturasXML.empresa=ControlClientesDFacturas.empresa and FacturasXML.FEchaimportacion=ControlClientesDFActuras.FechaImportacion and FacturasXML.NombreFichero=ControlClientesDFacturas.NombreFichero and FacturasXML.cups=ControlClientesDFacturas.cups " _
                                      & "where Facturasxml.Empresa=@empresa And FacturasXML.Estado Like @estado And FacturasXML.TipoFichero Like @tipo And FacturasXML.CodTipoFactura Like @codTipo " _
                                      & "And FacturasXML.FechaImportacion>=@desde And FacturasXML.FechaImportacion<=@hasta And FacturasXML.FechaFactura>=@desdeF And FacturasXML.FechaFactura<=@hastaF " _
                                      & "And FacturasXML.codigoIncidencia Like @codIn " _
                                      & "And FacturasXML.CUPS Like @cups And FacturasXML.codCliente=@cliente And isnull(ControlClientesDFacturas.cerrado,'N')=@Cierre " _
                                      & Retardo & " order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", db)
                        End If
                    End If
                    ' Here @cliente is added once for both period cases, whereas the incidences
                    ' path adds it inside each case. Either way, every text with
                    ' codCliente=@cliente receives it.
                    Consulta.Parameters.Add("@cliente", SqlDbType.Int).Value = cliente
                Else
                    If PeriodoFacturacion <> "" Then
                        If rbCierreTodos.Checked = True Then
                            Consulta = New SqlCommand("SELECT Facturasxml.* FROM FacturasXML inner join Abonados on Facturasxml.empresa=Abonados.empresa And FacturasXML.CodCliente=Abonados.codabonado " _
                                                  & "where FacturasXML.Empresa=@empresa And FacturasXML.Estado Like @estado " _
                                                  & "And FacturasXML.TipoFichero Like @tipo And FacturasXML.CodTipoFactura Like @codTipo " _
                                                  & "And FacturasXML.FechaImportacion>=@desde And FacturasXML.FechaImportacion<=@hasta " _
                                                  & "And FacturasXML.FechaFactura>=@desdeF And FacturasXML.FechaFactura<=@hastaF " _
                                                  & "And FacturasXML.codigoIncidencia Like @codIn " _
                                                  & "And FacturasXML.CUPS Like @cups And Abonados.periodoFacturacion=@Periodo " _
                                                  & Retardo & " order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", db)
                        Else
                            Consulta = New SqlCommand("SELECT Facturasxml.*,ControlClientesDFacturas.Cerrado FROM FacturasXML inner join Abonados on Facturasxml.empresa=Abonados.empresa And FacturasXML.CodCliente=Abonados.codabonado " _
                                      & "left join ControlClientesDFacturas on FacturasXML.empresa=ControlClientesDFacturas.empresa and FacturasXML.FEchaimportacion=ControlClientesDFActuras.FechaImportacion and FacturasXML.NombreFichero=ControlClientesDFacturas.NombreFichero and FacturasXML.cups=ControlClientesDFacturas.cups " _
                                      & "where FacturasXML.Empresa=@empresa And FacturasXML.Estado Like @estado And FacturasXML.TipoFichero Like @tipo And FacturasXML.CodTipoFactura Like @codTipo " _
                                      & "And FacturasXML.FechaImportacion>=@desde And FacturasXML.FechaImportacion<=@hasta And FacturasXML.FechaFactura>=@desdeF And FacturasXML.FechaFactura<=@hastaF " _
                                      & "And FacturasXML.codigoIncidencia Like @codIn " _
                                      & "And FacturasXML.CUPS Like @cups And Abonados.periodoFacturacion=@Periodo " _
                                      & "And isnull(ControlClientesDFacturas.cerrado,'N')=@Cierre " & Retardo _
                                      & " order by FacturasXML.codCliente, FacturasXML.FechaFactura, FacturasXML.NumFactura", db)
                        End If
                        Consulta.parameters.add("@Periodo", SqlDbType.NVarChar).value = PeriodoFacturacion
                    Else
                        If rbCierreTodos.Checked = True Then
                            Consulta = New SqlCommand("SELECT * FROM FacturasXML " _
                                                      & "where Empresa=@empresa And Estado Like @estado " _
                                                      & "And TipoFichero Like @tipo And CodTipoFactura Like @codTipo And FechaImportacion>=@desde " _
                                                      & "And FechaImportacion<=@hasta And FechaFactura>=@desdeF And FechaFactura<=@hastaF And codigoIncidencia Like @codIn " _
                                                      & "And CUPS Like @cups " _
                                                      & Retardo & " order by codCliente, FechaFactura, NumFactura", db)
                        Else
                            Consulta = New SqlCommand("SELECT FacturasXML.*,ControlClientesDFacturas.Cerrado FROM FacturasXML left join ControlClientesDFacturas on FacturasXML.empresa=ControlClientesDFacturas.empresa and FacturasXML.FEchaimportacion=ControlClientesDFActuras.FechaImportacion and FacturasXML.NombreFichero=ControlClientesDFacturas.NombreFichero and FacturasXML.cups=ControlClientesDFacturas.cups " _
                                      & "where Facturasxml.Empresa=@empresa And Facturasxml.Estado Like @estado And Facturasxml.TipoFichero Like @tipo And Facturasxml.CodTipoFactura Like @codTipo " _
                                      & "And Facturasxml.FechaImportacion>=@desde And Facturasxml.FechaImportacion<=@hasta And Facturasxml.FechaFactura>=@desdeF And Facturasxml.FechaFactura<=@hastaF " _
                                      & "And Facturasxml.codigoIncidencia Like @codIn " _
                                      & "And Facturasxml.CUPS Like @cups And isnull(ControlClientesDFacturas.cerrado,'N')=@Cierre " _
                                      & Retardo _
                                      & " order by Facturasxml.codCliente, Facturasxml.FechaFactura, Facturasxml.NumFactura", db)
                        End If
                    End If
                End If
                ' Same shared parameters as on the incidences path; all eight texts here reference
                ' each of them.
                Consulta.Parameters.Add("@estado", SqlDbType.NVarChar).Value = EstadoAct & "%"
                Consulta.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = TipoAct & "%"
                Consulta.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = CodTipoFactura & "%"
                Consulta.Parameters.Add("@desde", SqlDbType.DateTime).Value = FechaInicio
                Consulta.Parameters.Add("@hasta", SqlDbType.DateTime).Value = FechaFin
                Consulta.Parameters.Add("@desdeF", SqlDbType.DateTime).Value = FechaIniFactura
                Consulta.Parameters.Add("@hastaF", SqlDbType.DateTime).Value = FechaFinFactura
                Consulta.Parameters.Add("@codIn", SqlDbType.NVarChar).Value = codIncidencia.ToString & "%"
                Consulta.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                Consulta.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups & "%"
                If rbCierreTodos.Checked = True Then 'Parametro todos
                Else
                    Consulta.Parameters.Add("@Cierre", SqlDbType.NVarChar).Value = Cierre
                End If
                ' A CommandTimeout of 0 lets this query wait with no limit. Only this path sets
                ' it.
                Consulta.CommandTimeout = 0
                Da = New SqlDataAdapter(Consulta)
                DaC = New SqlCommandBuilder(Da)
                tablaDatos = New DataTable
                Da.Fill(tablaDatos)
            End If

            ' tablaFac gets the display headers that gridDatos shows. The two dates are DateTime
            ' and CodigoIncidencia is Int32; everything else, including Codigo Cliente, is stored
            ' as text.
            Dim tablaFac As DataTable = New DataTable
            tablaFac.Columns.Add(New DataColumn("Nombre Fichero", System.Type.GetType("System.String")))
            tablaFac.Columns.Add(New DataColumn("Fecha Importacion", System.Type.GetType("System.DateTime")))
            tablaFac.Columns.Add(New DataColumn("Tipo Fichero", System.Type.GetType("System.String")))
            tablaFac.Columns.Add(New DataColumn("Codigo Factura", System.Type.GetType("System.String")))
            tablaFac.Columns.Add(New DataColumn("FacturaATR", System.Type.GetType("System.String")))
            tablaFac.Columns.Add(New DataColumn("Estado", System.Type.GetType("System.String")))
            tablaFac.Columns.Add(New DataColumn("CUPS", System.Type.GetType("System.String")))
            tablaFac.Columns.Add(New DataColumn("Codigo Cliente", System.Type.GetType("System.String")))
            tablaFac.Columns.Add(New DataColumn("Nombre Cliente", System.Type.GetType("System.String")))
            tablaFac.Columns.Add(New DataColumn("Direccion", System.Type.GetType("System.String")))
            tablaFac.Columns.Add(New DataColumn("Fecha Factura", System.Type.GetType("System.DateTime")))
            tablaFac.Columns.Add(New DataColumn("Fichero", System.Type.GetType("System.String")))
            tablaFac.Columns.Add(New DataColumn("CodigoIncidencia", System.Type.GetType("System.Int32")))
            tablaFac.Columns.Add(New DataColumn("TextoIncidencia", System.Type.GetType("System.String")))
            tablaFac.Columns.Add(New DataColumn("FicheroMostrar", System.Type.GetType("System.String")))
            tablaFac.Columns.Add(New DataColumn("CodEmisora", System.Type.GetType("System.String")))
            tablaFac.Columns.Add(New DataColumn("RetardoAutoconsumo", System.Type.GetType("System.String")))

            ' conta is reset and then counts each added row, so at the end it equals
            ' tablaFac.Rows.Count.
            conta = 0
            For Each fila As DataRow In tablaDatos.Rows
                'Busco el cliente para tener nombre y direccion
                Dim ConsClientes As SqlCommand = New SqlCommand("SELECT  dbo.Abonados.CodAbonado, dbo.abonados.NombreAbonado, dbo.Abonados.CUPS, dbo.DOMICILIOS.nombreCalle, dbo.Abonados.NumDomicilio, dbo.Abonados.extnumerodomici1, dbo.Ciudades.[texto-ciudad] " _
                                                         & "FROM dbo.Abonados INNER JOIN dbo.DOMICILIOS ON dbo.Abonados.empresa = dbo.DOMICILIOS.Empresa And dbo.Abonados.Ciudad = dbo.DOMICILIOS.Ciudad And dbo.Abonados.Domicilio = dbo.DOMICILIOS.Codigo INNER JOIN " _
                                                         & "dbo.Ciudades ON dbo.Abonados.empresa = dbo.Ciudades.empresa And dbo.Abonados.Ciudad = dbo.Ciudades.codigo " _
                                                         & "where abonados.empresa=@empresa and codAbonado=@codAbonado", db)
                ' One lookup per invoice row, so N invoices cost N extra queries on db. Because
                ' the joins to DOMICILIOS and Ciudades are inner joins, a client whose street or
                ' city code finds no match returns no row at all.
                ConsClientes.Parameters.AddWithValue("@empresa", CodigoEmpresa)
                ConsClientes.Parameters.AddWithValue("@codAbonado", fila("codCliente"))
                Dim DaCli As SqlDataAdapter = New SqlDataAdapter(ConsClientes)
                Dim DaiCli As SqlCommandBuilder = New SqlCommandBuilder(DaCli)
                Dim tablaCli As DataTable = New DataTable
                ' tablaCli is empty when nothing matches. If it holds several rows, only the first
                ' is used below.
                DaCli.Fill(tablaCli)

                Dim row As System.Data.DataRow = tablaFac.NewRow()
                row("Nombre Fichero") = fila("NombreFichero")
                row("Fecha Importacion") = fila("FechaImportacion")
                row("Tipo Fichero") = fila("TipoFichero")
                ' "Codigo Factura" takes CodTipoFactura and "FacturaATR" takes NumFactura, so the
                ' display names differ from the source columns.
                row("Codigo Factura") = fila("CodTipoFactura")
                row("FacturaATR") = fila("NumFactura")
                row("CodEmisora") = fila("CodEmisora")
                row("Estado") = fila("Estado")
                row("CUPS") = fila("CUPS")

                row("Codigo Cliente") = fila("CodCliente")
                ' A client with no lookup row gets empty strings, not DBNull, for name and
                ' address.
                If tablaCli.Rows.Count = 0 Then
                    row("Nombre Cliente") = ""
                    row("Direccion") = ""
                Else
                    row("Nombre Cliente") = tablaCli.Rows(0)("NombreAbonado")
                    ' ToString on DBNull gives "", so a NULL or empty extension both give the bare
                    ' street name. A street Mayor with extension 3B gives "Mayor, 3B".
                    If tablaCli.Rows(0)("extnumerodomici1").ToString = "" Then
                        row("Direccion") = tablaCli.Rows(0)("nombreCalle")
                    Else
                        row("Direccion") = tablaCli.Rows(0)("nombreCalle") & ", " & tablaCli.Rows(0)("extnumerodomici1")
                    End If
                End If

                row("Fecha Factura") = fila("FechaFactura")
                row("Fichero") = fila("Fichero")
                ' FicheroMostrar holds at most the first 1000 characters of Fichero. Strings.Left
                ' returns the whole text when it is shorter, and a NULL Fichero becomes "".
                row("FicheroMostrar") = Strings.Left(fila("Fichero").ToString, 1000)

                ' "codigoIncidencia" still finds the column "CodigoIncidencia", because a
                ' DataTable column lookup falls back to a case-insensitive match when there is no
                ' exact one.
                row("codigoIncidencia") = fila("codigoIncidencia")
                row("TextoIncidencia") = fila("TextoIncidencia")
                ' Every query selects FacturasXML.*, so RetardoAutoconsumo is present in each
                ' source row whichever variant ran.
                row("RetardoAutoconsumo") = fila("RetardoAutoconsumo")

                tablaFac.Rows.Add(row)
                conta += 1
            Next

            ' Binding happens only after every row is built, so an exception anywhere above leaves
            ' the grid showing its previous data.
            gridDatos.SetDataBinding(tablaFac, "", True)
        Catch ex As Exception
            ' Only the exception message is shown and nothing is rethrown, so the caller carries
            ' on as if the load had finished.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

#End Region
End Class
