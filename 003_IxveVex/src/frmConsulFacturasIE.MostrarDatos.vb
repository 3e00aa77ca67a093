' Loads invoice rows from IEFacturas for the current company and a date range, shows them and a
' per-Porcentaje summary in two grids, and fills total boxes from in-memory sums over the loaded
' rows. Visualizar_Click checks that both dates are filled, then MostrarDatos builds one set of
' optional filter fragments and uses it in both the detail query and the summary query, so the two
' grids always agree. The ordering radio buttons re-run the query through that same click.
' Imprimir toggles a print panel whose report radio buttons fill a temp table, read it back and
' pass the rows to a Crystal Reports document shown in crv. The limpieza flag, set by
' QuitarPanelImprimir, stops the reset of those radio buttons from starting another report.
Imports System.Data
Imports System.Data.SqlClient
Imports C1.Win.C1TrueDBGrid
Partial Public Class frmConsulFacturasIE
    Inherits System.Windows.Forms.Form

    Private Sub Visualizar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Visualizar.Click
        Try
            ' Only checks that the dates are present; text that is not a date passes here and
            ' fails later in DateTime.Parse inside MostrarDatos, which reports it through its own
            ' handler.
            If TxtDesde.Text = "" OrElse TxtHasta.Text = "" Then
                MessageBox.Show("Debe introducir Fecha Inicial y Final", "Welnerio")
            Else
                MostrarDatos()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub MostrarDatos()
        Try
            ' Each fragment starts empty and is appended to the WHERE clause only when its option
            ' is set, so with nothing set the query filters on company and dates alone.
            Dim ComunidadWHERE As String = ""
            Dim ExencionWHERE As String = ""
            Dim MinimoWHERE As String = ""

            ' The wait cursor is put back in the Finally block, so it is restored even when the
            ' query or parsing throws.
            Cursor = Cursors.WaitCursor
            If TxtCom.Text <> "" Then
                ' @CodigoComunidad is added to both commands on every run, but the SQL refers to
                ' it only when this fragment is present.
                ComunidadWHERE = " AND IEF.Comunidad=@CodigoComunidad"
            End If
            If chExencion.Checked = True Then
                ExencionWHERE = " and isnull(IEF.Anexo,'')<>'' "
            End If
            If ChkMinimo.Checked = True Then
                ' Keeps rows taxed at 0.5 whose invoice rate is neither 0.5 nor 0, and that either
                ' have no exemption or whose rounded ImporteIE equals the minimum fee. The fee is
                ' MinimoIE (0.5 when the subscriber value is null or 0) times kWh / 1000; for
                ' example 3000 kWh gives 0.5*3000/1000 = 1.50, or 3.00 when minimoie is 1.
                MinimoWHERE = " and IEF.Porcentaje = 0.5 And IEF.porcentajeFactura <> 0.5 And IEF.porcentajeFactura <> 0 and (IEF.PorcentajeExencion=0 or round((case isnull(abonados.minimoie,0) when 0 then 0.5 else abonados.minimoie end)*iEF.kwh/1000,2)=round(isnull(ief.importeie,0),2)) "
            End If

            sql = "SELECT IEF.[FechaFactura] , IEF.[Factura], IEF.[Cliente], IEF.[NombreCliente] , IEF.[DNI], IEF.[CUPS], PRO.[Prov-nom] AS Provincia, "
            sql = sql & "IEF.[PorcentajeExencion] , IEF.[PorcentajeAplicar] , isnull(IEF.[BaseIE],0) as BaseIE , "
            sql = sql & "case isnull(IEF.PorcentajeFactura,-1) when -1 then IEF.[Porcentaje] else IEF.Porcentaje end as Porcentaje , isnull(IEF.PorcentajeFactura,0) as PorcentajeFactura,"
            sql = sql & "IEF.[Coeficiente], round(isnull(IEF.[ImporteIE],0),2) as ImporteIE,IEF.Concepto,IEF.Tarifa,IEF.kWh,"
            ' This MinimoIE and the CuotaMinimo below repeat the expression used by MinimoWHERE,
            ' so the in-memory filters further down can test the same condition row by row.
            sql = sql & "isnull(IEF.BaseLiquidable,0) as BaseLiquidable,(case isnull(abonados.minimoie,0) when 0 then 0.5 else abonados.minimoie end) as MinimoIE,"
            sql = sql & "round((case isnull(abonados.minimoie,0) when 0 then 0.5 else abonados.minimoie end)*iEF.kwh/1000,2) as CuotaMinimo "
            ' Left joins keep invoices with no matching province or subscriber; for those rows
            ' Provincia is null and MinimoIE falls back to 0.5.
            sql = sql & " FROM [IEFacturas] IEF left JOIN TablaProvincias PRO ON IEF.Empresa= PRO.[prov-emp] AND IEF.Provincia=PRO.[prov-cod]"
            sql = sql & "left join abonados on IeF.empresa=Abonados.empresa and IEF.cliente=Abonados.codabonado  WHERE IEF.Empresa=@Empresa AND IEF.FechaFactura >= @FechaInicial AND IEF.FechaFactura<=@FechaFinal" & ComunidadWHERE & ExencionWHERE & MinimoWHERE

            ' If none of the three order buttons is checked, no ORDER BY is added and the rows
            ' come back in whatever order the server returns.
            If rbFecha.Checked = True Then
                sql = sql & " ORDER BY IEF.FechaFactura ASC,IEF.Factura ASC"
            ElseIf rbFactura.Checked = True Then
                sql = sql & " ORDER BY IEF.Factura ASC"
            ElseIf rbCliente.Checked = True Then
                sql = sql & " ORDER BY IEF.Cliente ASC,IEF.Factura ASC"
            End If

            cmd = New SqlCommand(sql, db)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            ' Both dates are parsed with the current culture; an unparseable value throws and ends
            ' the method in the catch below, before any grid is rebound.
            cmd.Parameters.Add("@FechaInicial", SqlDbType.DateTime).Value = DateTime.Parse(TxtDesde.Text)
            cmd.Parameters.Add("@FechaFinal", SqlDbType.DateTime).Value = DateTime.Parse(TxtHasta.Text)
            cmd.Parameters.Add("@CodigoComunidad", SqlDbType.Int).Value = CodCom
            da = New SqlDataAdapter(cmd)
            ' dtDatos is replaced on every run and is the only source of the totals computed
            ' below, so they always match the detail grid.
            dtDatos = New DataTable
            da.Fill(dtDatos)
            ' The True argument keeps the grid's existing column layout instead of rebuilding
            ' columns from the table; GridDatos_FormatText depends on those column positions.
            GridDatos.SetDataBinding(dtDatos, "", True)

            ' The summary has no province join but keeps the abonados join, because MinimoWHERE
            ' refers to abonados.minimoie and would not compile without it.
            Dim sqlResumen As String = "SELECT IEF.Porcentaje , sum(BaseIE) as SumaBaseIE , sum(BaseLiquidable) as SumaBaseLiquidable , sum(ImporteIE) as SumaImporteIE "
            sqlResumen = sqlResumen & " FROM [IEFacturas] as IEF left join abonados on IeF.empresa=Abonados.empresa and IEF.cliente=Abonados.codabonado  WHERE IEF.Empresa=@Empresa AND IEF.FechaFactura >= @FechaInicial AND IEF.FechaFactura<=@FechaFinal" & ComunidadWHERE & ExencionWHERE & MinimoWHERE
            sqlResumen = sqlResumen & " group by Porcentaje order by Porcentaje"
            cmdResumen = New SqlCommand(sqlResumen, db)
            cmdResumen.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            cmdResumen.Parameters.Add("@FechaInicial", SqlDbType.DateTime).Value = DateTime.Parse(TxtDesde.Text)
            cmdResumen.Parameters.Add("@FechaFinal", SqlDbType.DateTime).Value = DateTime.Parse(TxtHasta.Text)
            cmdResumen.Parameters.Add("@CodigoComunidad", SqlDbType.Int).Value = CodCom
            daResumen = New SqlDataAdapter(cmdResumen)
            dtDatosResumen = New DataTable
            daResumen.Fill(dtDatosResumen)
            GridDatosResumen.SetDataBinding(dtDatosResumen, "", True)

            ' The totals are computed only when rows exist; with zero rows every box is cleared
            ' and a message is shown.
            If dtDatos.Rows.Count > 0 Then
                If dtDatos.Compute("sum(BaseIE)", "") <> 0 Then
                    txtSumaBase.Text = Format(dtDatos.Compute("sum(BaseIE)", ""), "###,##0.00")
                Else
                    txtSumaBase.Text = ""
                End If
                If dtDatos.Compute("sum(kWh)", "") <> 0 Then
                    TxtSumakWh.Text = Format(dtDatos.Compute("sum(kWh)", ""), "###,##0")
                Else
                    TxtSumakWh.Text = ""
                End If
                ' Compute returns DBNull when no row matches the filter, so that case is tested
                ' before comparing with zero. This filter is the in-memory form of MinimoWHERE,
                ' restricted here to subscribers whose MinimoIE is not 1.
                If dtDatos.Compute("sum(kWh)", "Porcentaje = 0.5 And porcentajeFactura<>0.5 and porcentajeFactura<>0 and (PorcentajeExencion=0 or cuotaminimo=importeie) and MinimoIE<>1") IsNot DBNull.Value AndAlso dtDatos.Compute("sum(kWh)", "Porcentaje = 0.5 And porcentajeFactura<>0.5 and porcentajeFactura<>0 and (PorcentajeExencion=0 or cuotaminimo=importeie) and MinimoIE<>1") <> 0 Then
                    TxtSumakWhMin5.Text = Format(dtDatos.Compute("sum(kWh)", "Porcentaje = 0.5 And porcentajeFactura<>0.5 and porcentajeFactura<>0 and (PorcentajeExencion=0 or cuotaminimo=importeie) and MinimoIE<>1"), "###,##0")
                Else
                    TxtSumakWhMin5.Text = "0"
                End If
                ' Same minimum-fee condition as above, but only for rows whose MinimoIE is exactly
                ' 1, so the two kWh boxes split the minimum-fee rows between them.
                If dtDatos.Compute("sum(kWh)", "Porcentaje = 0.5 And porcentajeFactura<>0.5 and porcentajeFactura<>0 and (PorcentajeExencion=0 or cuotaminimo=importeie) and MinimoIE=1") IsNot DBNull.Value AndAlso dtDatos.Compute("sum(kWh)", "Porcentaje = 0.5 And porcentajeFactura<>0.5 and porcentajeFactura<>0 and (PorcentajeExencion=0 or cuotaminimo=importeie) and minimoie=1") <> 0 Then
                    TxtSumakWhMin1.Text = Format(dtDatos.Compute("sum(kWh)", "Porcentaje = 0.5 And porcentajeFactura<>0.5 and porcentajeFactura<>0 and (PorcentajeExencion=0 or cuotaminimo=importeie) and MinimoIE=1"), "###,##0")
                Else
                    TxtSumakWhMin1.Text = "0"
                End If
                If dtDatos.Compute("sum(BaseLiquidable)", "") <> 0 Then
                    txtSumaBaseL.Text = Format(dtDatos.Compute("sum(BaseLiquidable)", ""), "###,##0.00")
                Else
                    txtSumaBaseL.Text = ""
                End If
                ' Rows at Porcentaje 0.5 are left out of this total and counted in the separate
                ' boxes that follow.
                If dtDatos.Compute("sum(ImporteIE)", "Porcentaje <> 0.5") IsNot DBNull.Value AndAlso dtDatos.Compute("sum(ImporteIE)", "Porcentaje <> 0.5") <> 0 Then
                    txtSumaImporte.Text = Format(dtDatos.Compute("sum(ImporteIE)", "Porcentaje <> 0.5"), "###,##0.00")
                Else
                    txtSumaImporte.Text = "0"
                End If
                ' Rows at rate 0.5 split two ways: invoices that also carry 0.5 are counted here,
                ' and those with an invoice rate other than 0 fall under the minimum totals below.
                If dtDatos.Compute("sum(ImporteIE)", "Porcentaje = 0.5 And porcentajeFactura=0.5") IsNot DBNull.Value AndAlso dtDatos.Compute("sum(ImporteIE)", "Porcentaje = 0.5 And porcentajeFactura=0.5") <> 0 Then
                    txtSumaImporteRD2021.Text = Format(dtDatos.Compute("sum(ImporteIE)", "Porcentaje = 0.5 And porcentajeFactura=0.5"), "###,##0.00")
                Else
                    txtSumaImporteRD2021.Text = "0"
                End If
                If dtDatos.Compute("sum(ImporteIE)", "Porcentaje = 0.5 And porcentajeFactura<>0.5 and porcentajeFactura<>0 and (PorcentajeExencion=0 or cuotaminimo=importeie) and MinimoIE<>1") IsNot DBNull.Value AndAlso dtDatos.Compute("sum(ImporteIE)", "Porcentaje = 0.5 And porcentajeFactura<>0.5 and porcentajeFactura<>0 and (PorcentajeExencion=0 or cuotaminimo=importeie) and MinimoIE<>1") <> 0 Then
                    txtSumaImporteRD2021Min.Text = Format(dtDatos.Compute("sum(ImporteIE)", "Porcentaje = 0.5 And porcentajeFactura<>0.5 and porcentajeFactura<>0 and (PorcentajeExencion=0 or cuotaminimo=importeie) and MinimoIE<>1"), "###,##0.00")
                Else
                    txtSumaImporteRD2021Min.Text = "0"
                End If
                If dtDatos.Compute("sum(ImporteIE)", "Porcentaje = 0.5 And porcentajeFactura<>0.5 and porcentajeFactura<>0 and (PorcentajeExencion=0 or cuotaminimo=importeie) and MinimoIE=1") IsNot DBNull.Value AndAlso dtDatos.Compute("sum(ImporteIE)", "Porcentaje = 0.5 And porcentajeFactura<>0.5 and porcentajeFactura<>0 and (PorcentajeExencion=0 or cuotaminimo=importeie) and MinimoIE=1") <> 0 Then
                    txtSumaImporteRD2021Min1.Text = Format(dtDatos.Compute("sum(ImporteIE)", "Porcentaje = 0.5 And porcentajeFactura<>0.5 and porcentajeFactura<>0 and (PorcentajeExencion=0 or cuotaminimo=importeie) and minimoie=1"), "###,##0.00")
                Else
                    txtSumaImporteRD2021Min1.Text = "0"
                End If
            Else
                txtSumaBase.Text = ""
                txtSumaBaseL.Text = ""
                txtSumaImporte.Text = ""
                txtSumaImporteRD2021.Text = ""
                txtSumaImporteRD2021Min.Text = ""
                txtSumaImporteRD2021Min1.Text = ""
                TxtSumakWh.Text = ""
                TxtSumakWhMin5.Text = ""
                TxtSumakWhMin1.Text = ""
                MessageBox.Show("No existen datos con los criterios indicados", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub GridDatos_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles GridDatos.FormatText
        Try
            ' Only columns from index 9 onward are formatted; earlier columns show their raw text.
            ' A zero shows as blank, index 9 gets no decimals, index 14 gets eight, and the rest
            ' get two, so 1234.567 in column 10 shows as 1,234.57 with English separators.
            If e.ColIndex >= 9 Then
                If Trim(e.Value) <> "" Then
                    ' Any non-numeric text in these columns makes Double.Parse throw, and the
                    ' catch shows the message.
                    Dim I As Double = Double.Parse(e.Value)
                    If I = 0 Then
                        e.Value = ""
                        Exit Sub
                    End If
                    If e.ColIndex = 9 Then
                        e.Value = Format(I, "###,##0")
                    ElseIf e.ColIndex <> 14 Then
                        e.Value = Format(I, "###,##0.00")
                    Else
                        e.Value = Format(I, "###,##0.00000000")
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub GridDatosResumen_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles GridDatosResumen.FormatText
        Try
            ' Every summary column after the first (Porcentaje) is formatted with two decimals,
            ' and zero sums show as blank.
            If e.ColIndex >= 1 Then
                If Trim(e.Value) <> "" Then
                    Dim I As Double = Double.Parse(e.Value)
                    If I = 0 Then
                        e.Value = ""
                        Exit Sub
                    Else
                        e.Value = Format(I, "###,##0.00")
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves all three order buttons. CheckedChanged is raised for the button that
    ''' loses the check as well as the one that gains it, and each call re-runs the query through
    ''' Visualizar_Click when both dates are set.
    ''' </summary>
    Private Sub rbFecha_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbFecha.CheckedChanged, rbFactura.CheckedChanged, rbCliente.CheckedChanged
        Try
            If TxtDesde.Text <> "" And TxtHasta.Text <> "" Then
                Visualizar.PerformClick()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Imprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Imprimir.Click
        Try
            ' Acts as a toggle: the first click sizes and shows the print panel over the other
            ' controls, and the next click hides it.
            If Not Me.pnlImpr.Visible Then
                Me.pnlImpr.Size = New Size(374, 158)
                Me.pnlImpr.Visible = True
                Me.pnlImpr.BringToFront()
            Else
                Me.pnlImpr.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub rbInforme_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbCom.CheckedChanged, rbPantalla.CheckedChanged
        ' QuitarPanelImprimir sets limpieza while it unchecks these radio buttons, so the
        ' CheckedChanged events that reset raises return here without building a report.
        If limpieza Then Exit Sub
        If TxtDesde.Text = "" OrElse TxtHasta.Text = "" Then
            MessageBox.Show("Debe especificar el intervalo de fechas para imprimir los informes")
            QuitarPanelImprimir()
            TxtDesde.Focus()
            Exit Sub
        End If
        ' The table and report document are created before the drop, so a failed drop still leaves
        ' them ready for the listing query.
        Dim DatosTabla As New DataTable
        Dim Informe As New crConsulFacturas
        Try
            ' #tmpcrConsulFacturas is a temp table filled by SELECT INTO, which fails if the table
            ' still exists, so it is dropped first. Errors from the drop are ignored here and only
            ' show up when the SELECT INTO runs.
            sql = "IF OBJECT_ID('tempdb..#tmpcrConsulFacturas') IS NOT NULL DROP TABLE #tmpcrConsulFacturas"
            cmd = New SqlCommand(sql, db)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try
        Try
        ' The community filter is used only in the screen listing; the per-community listing
        ' always covers every community.
        Dim ComunidadesWHERE As String = ""
        Dim ExencionWHERE As String = ""

        If TxtCom.Text <> "" Then
            ComunidadesWHERE = " AND IEF.Comunidad=@Comunidad"
        End If

        If chExencion.Checked Then
            ' For reports the exemption box selects rows with a nonzero PorcentajeExencion,
            ' whereas MostrarDatos selects rows with a non-empty Anexo.
            ExencionWHERE = " and isnull(IEF.PorcentajeExencion,0)<>0"
        End If

        Dim Titulo As String
        If Me.rbPantalla.Checked Then
            sql = "SELECT IEF.[FechaFactura] , IEF.[Factura], IEF.[Cliente], IEF.[NombreCliente] , IEF.[DNI], IEF.[CUPS], PRO.[Prov-nom] AS Provincia, IEF.Comunidad AS Comunidad, IEF.[PorcentajeExencion] , IEF.[PorcentajeAplicar] , IEF.[BaseIE] , IEF.[BaseLiquidable] , IEF.[Porcentaje], IEF.[Coeficiente], IEF.[ImporteIE],IEF.Concepto,IEF.Tarifa,IEF.kWh INTO #tmpcrConsulFacturas "
            ' Unlike the grid query, this joins provinces with INNER JOIN, so invoices without a
            ' matching province are left out of the report.
            sql = sql & " FROM [IEFacturas] IEF INNER JOIN TablaProvincias PRO ON IEF.Provincia=PRO.[prov-cod] and ief.empresa=pro.[prov-emp] "
            sql = sql & " WHERE IEF.Empresa=@Empresa AND IEF.FechaFactura >= @FechaInicial AND IEF.FechaFactura<=@FechaFinal" & ComunidadesWHERE & ExencionWHERE
            If rbFecha.Checked = True Then
                sql = sql & " ORDER BY IEF.FechaFactura ASC"
            ElseIf rbFactura.Checked = True Then
                sql = sql & " ORDER BY IEF.Factura ASC"
            ElseIf rbCliente.Checked = True Then
                sql = sql & " ORDER BY IEF.Cliente ASC"
            End If
            cmd = New SqlCommand(sql, db)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@FechaInicial", SqlDbType.DateTime).Value = DateTime.Parse(TxtDesde.Text)
            cmd.Parameters.Add("@FechaFinal", SqlDbType.DateTime).Value = DateTime.Parse(TxtHasta.Text)
            cmd.Parameters.Add("@Comunidad", SqlDbType.Int).Value = CodCom
            ' A temp table made by a parameterized command lasts only as long as that command, so
            ' it is read back in the same batch.
            cmd.CommandText &= "; SELECT * FROM #tmpcrConsulFacturas"
            da = New SqlDataAdapter(cmd)
            da.Fill(DatosTabla)
            Titulo = "Listado General según Pantalla"
        ElseIf rbCom.Checked Then
            sql = "SELECT IEF.[FechaFactura] , IEF.[Factura], IEF.[Cliente], IEF.[NombreCliente] , IEF.[DNI], IEF.[CUPS], PRO.[Prov-nom] AS Provincia, IEC.Descripcion AS Comunidad, IEF.[PorcentajeExencion] , IEF.[PorcentajeAplicar] , IEF.[BaseIE] , IEF.[BaseLiquidable] , IEF.[Porcentaje], IEF.[Coeficiente], IEF.[ImporteIE] INTO #tmpcrConsulFacturas "
            ' The join to IEComunidades supplies the community name instead of its code, and
            ' invoices whose community has no row for the company are dropped.
            sql = sql & " FROM [IEFacturas] IEF INNER JOIN TablaProvincias PRO ON IEF.Provincia=PRO.[prov-cod] and IEF.empresa=pro.[prov-emp] INNER JOIN IEComunidades IEC on IEF.Comunidad=IEC.Codigo and ief.empresa=IEC.[Empresa] "
            sql = sql & " WHERE IEF.Empresa=@Empresa AND IEF.FechaFactura >= @FechaInicial AND IEF.FechaFactura<=@FechaFinal" & ExencionWHERE
            If rbFecha.Checked = True Then
                sql = sql & " ORDER BY IEF.Comunidad ASC, IEF.Provincia ASC, IEF.FechaFactura ASC"
            ElseIf rbFactura.Checked = True Then
                sql = sql & " ORDER BY IEF.Comunidad ASC, IEF.Provincia ASC, IEF.Factura ASC"
            ElseIf rbCliente.Checked = True Then
                sql = sql & " ORDER BY IEF.Comunidad ASC, IEF.Provincia ASC, IEF.Cliente ASC"
            End If

            cmd = New SqlCommand(sql, db)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@FechaInicial", SqlDbType.DateTime).Value = DateTime.Parse(TxtDesde.Text)
            cmd.Parameters.Add("@FechaFinal", SqlDbType.DateTime).Value = DateTime.Parse(TxtHasta.Text)
            ' A temp table made by a parameterized command lasts only as long as that command, so
            ' it is read back in the same batch.
            cmd.CommandText &= "; SELECT * FROM #tmpcrConsulFacturas"
            da = New SqlDataAdapter(cmd)
            da.Fill(DatosTabla)
            Titulo = "Listado General por Comunidades"
        Else
            ' Reached when neither report button is checked, for example when the handler runs for
            ' the button that has just been unchecked.
            Exit Sub
        End If
        ' Each value is wrapped in single quotes so the Crystal formula field reads it as a string
        ' literal.
        Informe.DataDefinition.FormulaFields("Empresa").Text = "'" & NombreEmpresa & "'"
        Informe.DataDefinition.FormulaFields("Titulo").Text = "'" & Titulo & "'"
        Informe.DataDefinition.FormulaFields("FechaIni").Text = "'" & TxtDesde.Text & "'"
        Informe.DataDefinition.FormulaFields("FechaFin").Text = "'" & TxtHasta.Text & "'"
        ' The report receives "SI" or "NO" to tell it which listing layout it is showing.
        Informe.DataDefinition.FormulaFields("ListadoCom").Text = "'" & IIf(rbCom.Checked = True, "SI", "NO") & "'"
        Informe.SetDataSource(DatosTabla)
        QuitarPanelImprimir()
        ' The previous document is taken before the viewer gets the new one and is closed and
        ' disposed only afterwards, so the viewer never points at a disposed report.
        Dim crAnterior As CrystalDecisions.CrystalReports.Engine.ReportDocument = TryCast(crv.ReportSource, CrystalDecisions.CrystalReports.Engine.ReportDocument)
        crv.ReportSource = Informe
        If crAnterior IsNot Nothing Then
            crAnterior.Close()
            crAnterior.Dispose()
        End If
        crv.Visible = True
        crv.BringToFront()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub QuitarPanelImprimir()
        ' limpieza is raised around the resets so that the CheckedChanged events they cause do
        ' nothing in rbInforme_CheckedChanged; it is cleared again before returning.
        limpieza = True
        rb560.Checked = False
        rbPantalla.Checked = False
        rbCom.Checked = False
        pnlImpr.Visible = False
        limpieza = False
    End Sub
End Class
