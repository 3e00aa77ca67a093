' Defines a purchase invoice query form with two grids that share one result table. On load it
' sets default filters for the current year and calls Mostrardatos, then binds both grids to one
' sorted DataView over that table. Mostrardatos does the main work. It switches the column layout
' of both grids between an invoice layout and a period/process layout, builds and runs a
' parameterised SQL query from the filter boxes into a fresh dtGen, adds three computed base
' columns and fills the totals boxes under the grid. Two format fields keep the Base IVA number
' format of each grid across layout switches.
Partial Public Class FrmConsulFactuCompraEnergia
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds gridGen column 8's original NumberFormat, captured the first time the period layout
    ''' blanks it. It stays Nothing until that happens, and the invoice layout puts it back when it
    ''' is not Nothing.
    ''' </summary>
    Private FormatoBaseIVA As String = Nothing
    ''' <summary>
    ''' Same role as FormatoBaseIVA, but for GridGen1's column 8.
    ''' </summary>
    Private FormatoBaseIVA1 As String = Nothing

    ''' <summary>
    ''' Sets up the initial state: type 0, the first combo entry, row colours and a date range
    ''' covering the whole current year. That range is written day-first as text, copied to the date
    ''' pickers and stored in Desde/Hasta. The data is then loaded.
    ''' </summary>
    Private Sub FrmConsulFactuCompraEnergia_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Any failing statement shows its message and then resumes at the next statement, so the
        ' rest of the setup still runs after one error.
        On Error GoTo Error1
        Tipo = 0
        ComboTipo.SelectedIndex = 0
        ' Captures the two alternating row colours from gridGen's even-row style before any data
        ' is bound.
        ColorPar = gridGen.EvenRowStyle.BackColor2
        ColorImpar = gridGen.EvenRowStyle.BackColor
        TxtDesde.Text = "01/01/" & Year(Now)
        TxtHasta.Text = "31/12/" & Year(Now)
        DTPDesde.Text = TxtDesde.Text.ToString
        DTPHasta.Text = TxtHasta.Text.ToString
        Desde = TxtDesde.Text
        Hasta = TxtHasta.Text
        ' Must run before the DataView is built below, because Mostrardatos creates the dtGen
        ' table the view wraps.
        Mostrardatos()
        TabPage2.BringToFront()

        ' The view adds the sort by supplier, series and number, and replaces the unsorted binding
        ' that Mostrardatos set on both grids, so GridGen1 keeps listing gridGen's rows.
        dvGen = New DataView(dtGen)
        gridGen.SetDataBinding(dvGen, "", True)
        GridGen1.SetDataBinding(dvGen, "", True)
        ' The sort is set after both grids are bound. The view reorders the rows it exposes, so
        ' both grids show the sorted order at once.
        dvGen.Sort = "Proveedor,Serie,NumeroFactura"
        Exit Sub
Error1:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Does not take the filter values as arguments: it reads Tipo, ComboTipo and the TxtDesde,
    ''' TxtHasta and TxtCodProv boxes at call time. On success it replaces dtGen with a new table,
    ''' so anything still holding the old table keeps the stale rows.
    ''' </summary>
    Private Sub Mostrardatos()
        Try
            ' Tipo 0 or 2 selects the invoice layout: dates, three base columns and wider amount
            ' columns. Any other value selects the period layout, which uses the same column slots
            ' for period, process and amount fields.
            If Tipo = 0 Or Tipo = 2 Then
                gridGen.Columns(4).Caption = "C/V"
                gridGen.Columns(6).Caption = "Fecha"
                gridGen.Columns(6).DataField = "FechaFactura"
                gridGen.Columns(7).Caption = "Fecha Compra"
                gridGen.Columns(7).DataField = "HastaFecha"
                gridGen.Columns(8).Caption = "Base IVA"
                gridGen.Columns(8).DataField = "BaseIVA"
                ' Restores the format saved by the period branch. On the very first pass, before
                ' that branch has ever run, the designer format is left untouched.
                If FormatoBaseIVA IsNot Nothing Then gridGen.Columns(8).NumberFormat = FormatoBaseIVA
                gridGen.Columns(9).Caption = "Base ISP"
                gridGen.Columns(9).DataField = "BaseISP"
                gridGen.Columns(10).Caption = "Base Exenta"
                gridGen.Columns(10).DataField = "BaseExenta"
                gridGen.Splits(0).DisplayColumns(1).Width = 180
                gridGen.Splits(0).DisplayColumns(2).Width = 70
                gridGen.Splits(0).DisplayColumns(3).Width = 80
                gridGen.Splits(0).DisplayColumns(6).Width = 63
                gridGen.Splits(0).DisplayColumns(7).Width = 67
                gridGen.Splits(0).DisplayColumns(8).Width = 60
                gridGen.Splits(0).DisplayColumns(9).Width = 67
                gridGen.Splits(0).DisplayColumns(10).Width = 67
                gridGen.Splits(0).DisplayColumns(11).Width = 67
                gridGen.Splits(0).DisplayColumns(12).Width = 67

                ' GridGen1 gets the same caption and field changes for slots 6, 8 and 9 but keeps
                ' fewer columns, so only those slots are retargeted.
                GridGen1.Columns(6).Caption = "Fecha"
                GridGen1.Columns(6).DataField = "FechaFactura"
                GridGen1.Columns(8).Caption = "Base IVA"
                GridGen1.Columns(8).DataField = "BaseIVA"
                If FormatoBaseIVA1 IsNot Nothing Then GridGen1.Columns(8).NumberFormat = FormatoBaseIVA1
                GridGen1.Columns(9).Caption = "Base ISP"
                GridGen1.Columns(9).DataField = "BaseISP"

                GridGen1.Splits(0).DisplayColumns(1).Width = 180
                GridGen1.Splits(0).DisplayColumns(2).Width = 70
                GridGen1.Splits(0).DisplayColumns(3).Width = 80
                GridGen1.Splits(0).DisplayColumns(6).Width = 63
                ' Re-shows columns 7, 8 and 9, which the other branch hides, when switching back from
                ' that layout.
                gridGen.Splits(0).DisplayColumns(7).Visible = True
                gridGen.Splits(0).DisplayColumns(8).Visible = True
                gridGen.Splits(0).DisplayColumns(9).Visible = True
                GridGen1.Splits(0).DisplayColumns(9).Width = 67
                GridGen1.Splits(0).DisplayColumns(10).Width = 67
                GridGen1.Splits(0).DisplayColumns(11).Width = 67
            Else
                GridGen1.Columns(6).Caption = "Fecha"
                GridGen1.Columns(6).DataField = "FechaFactura"
                ' Column slots 7, 8 and 9 are hidden here even though 8 and 9 are retargeted just
                ' below. They stay hidden until the invoice branch shows them again.
                gridGen.Splits(0).DisplayColumns(7).Visible = False
                gridGen.Splits(0).DisplayColumns(8).Visible = False
                gridGen.Splits(0).DisplayColumns(9).Visible = False
                gridGen.Columns(8).Caption = "Per."
                gridGen.Columns(8).DataField = "PeriodoMes"
                ' Saves the format only while the field is still Nothing. For example, running
                ' this branch twice in a row saves the original format on the first pass. On the
                ' second pass it sees the field already set, so the saved value is not overwritten
                ' with the empty string set on the next line.
                If FormatoBaseIVA Is Nothing Then FormatoBaseIVA = gridGen.Columns(8).NumberFormat
                gridGen.Columns(8).NumberFormat = ""
                gridGen.Columns(9).Caption = "Proc."
                gridGen.Columns(9).DataField = "Proceso"
                gridGen.Columns(10).Caption = "Base Imp"
                gridGen.Columns(10).DataField = "SumaImportes"
                gridGen.Splits(0).DisplayColumns(1).Width = 180
                gridGen.Splits(0).DisplayColumns(2).Width = 70
                gridGen.Splits(0).DisplayColumns(3).Width = 120
                gridGen.Splits(0).DisplayColumns(6).Width = 67
                gridGen.Splits(0).DisplayColumns(8).Width = 39
                gridGen.Splits(0).DisplayColumns(9).Width = 37

                ' In this layout GridGen1's slot 6 shows the period year instead of the invoice
                ' date.
                GridGen1.Columns(6).Caption = "Año"
                GridGen1.Columns(6).DataField = "PeriodoAño"
                GridGen1.Columns(8).Caption = "Per."
                GridGen1.Columns(8).DataField = "PeriodoMes"
                If FormatoBaseIVA1 Is Nothing Then FormatoBaseIVA1 = GridGen1.Columns(8).NumberFormat
                GridGen1.Columns(8).NumberFormat = ""
                GridGen1.Columns(9).Caption = "Proc."
                GridGen1.Columns(9).DataField = "Proceso"
                GridGen1.Splits(0).DisplayColumns(1).Width = 280
                GridGen1.Splits(0).DisplayColumns(2).Width = 100
                GridGen1.Splits(0).DisplayColumns(6).Width = 67
                GridGen1.Splits(0).DisplayColumns(8).Width = 39
                GridGen1.Splits(0).DisplayColumns(9).Width = 37
            End If

            ' Mas collects the optional WHERE conditions and is cleared so filters from an earlier
            ' call don't pile up. Each condition is appended only when its box has text. The
            ' matching parameter is added further down under the same test, so the two sets of
            ' checks must stay in step.
            Mas.Clear()
            If Me.TxtDesde.Text <> "" Then Mas.Append(" and PoolComprasFacturasDatos.FechaFactura>=@Fecha1")
            If Me.TxtHasta.Text <> "" Then Mas.Append(" and PoolComprasFacturasDatos.FechaFactura<=@Fecha2")
            If Me.TxtCodProv.Text <> "" Then Mas.Append(" and PoolComprasFacturasDatos.Proveedor=@Proveedor")

            ' Joins the supplier table for the supplier name, plus the receipt and effect-status
            ' tables to expose the receipt status as Estado. The three IVA amounts are added with
            ' nulls counted as zero, and a null Traspasado reads as 'NO'. Company and
            ' purchase/settlement type are always filtered; the optional conditions are appended
            ' after them.
            cmdGen = New SqlClient.SqlCommand("Select PoolComprasFacturasDatos.Empresa,PoolComprasFacturasDatos.Proveedor,PoolComprasFacturasDatos.Serie, PoolComprasFacturasDatos.NumeroFactura,PoolComprasFacturasDatos.FechaFactura," _
                                              & "PoolComprasFacturasDatos.Referencia, PoolComprasFacturasDatos.DesdeFecha,PoolComprasFacturasDatos.HastaFecha,PoolComprasFacturasDatos.FormaPago, PoolComprasFacturasDatos.Domiciliacion,PoolComprasFacturasDatos.Vencimiento,PoolComprasFacturasDatos.ImporteRegula, " _
                                              & "PoolComprasFacturasDatos.ImportePagar,PoolComprasFacturasDatos.SumaImportes,PoolComprasFacturasDatos.PorcentajeIva, " _
                                              & "isnull(PoolComprasFacturasDatos.ImporteIVA1,0)+isnull(PoolComprasFacturasDatos.ImporteIva2,0)+isnull(PoolComprasFacturasDatos.ImporteIVA3,0) as ImporteIva, " _
                                              & "PoolComprasFacturasDatos.TotalFactura,PoolComprasFacturasDatos.NumeroRecibo,PoolComprasFacturasDatos.Observaciones, PoolComprasFacturasDatos.TipoFactura,PoolComprasFacturasDatos.CompraLiquidacion," _
                                              & "PoolComprasFacturasDatos.PeriodoAño, PoolComprasFacturasDatos.PeriodoMes,PoolComprasFacturasDatos.Proceso, " _
                                              & "TablaProveedores.[Pro-raz],[Situacion_Efecto].Descripcion_Efecto as Estado,PoolComprasFacturasDatos.Base1, " _
                                              & "PoolComprasFacturasDatos.Base2,PoolComprasFacturasDatos.Base3,PoolComprasFacturasDatos.PorcentajeIVA1, " _
                                              & "PoolComprasFacturasDatos.PorcentajeIVA2,PoolComprasFacturasDatos.PorcentajeIVA3,PoolComprasFacturasDatos.ISP1, " _
                                              & "PoolComprasFacturasDatos.ISP2,PoolComprasFacturasDatos.ISP3,PoolComprasFacturasDatos.Importe1,PoolComprasFacturasDatos.Importe2, " _
                                              & "PoolComprasFacturasDatos.Importe3,isnull(PoolComprasFacturasDatos.Traspasado,'NO') as Traspasado, " _
                                              & "PoolComprasFacturasDatos.CargoAbono, PoolComprasFacturasDatos.TipoEnergia, PoolComprasFacturasDatos.FechaFactura, PoolComprasFacturasDatos.EnergiaComprada" _
                                              & " from ((PoolComprasFacturasDatos left join TablaProveedores on PoolComprasFacturasDatos.empresa=TablaProveedores.[pro-emp] and PoolComprasFacturasDatos.Proveedor=TablaProveedores.[pro-cod])" _
                                              & " left join [ReciboPagos] on PoolComprasFacturasDatos.empresa=[ReciboPagos].codigo_empresa and PoolComprasFacturasDatos.NumeroREcibo=[ReciboPagos].Numero_recibo)" _
                                              & " left join [Situacion_Efecto] on [Recibopagos].codigo_empresa=[Situacion_Efecto].codigo_empresa" _
                                              & " and [ReciboPagos].Situacion_efecto=[Situacion_Efecto].Codigo_situacion_efecto" _
                                              & " where PoolComprasFacturasDatos.empresa=@Empresa and PoolComprasFacturasDatos.CompraLiquidacion=@Tipo " & Mas.ToString & " ", Datos.db)
            If Me.TxtDesde.Text <> "" Then
                ' CDate parses the box text. Text that is not a date throws, and the Catch below
                ' handles it.
                cmdGen.Parameters.Add("@Fecha1", SqlDbType.DateTime).Value = CDate(Me.TxtDesde.Text)
            End If
            If Me.TxtHasta.Text <> "" Then
                cmdGen.Parameters.Add("@Fecha2", SqlDbType.DateTime).Value = CDate(Me.TxtHasta.Text)
            End If
            If Me.TxtCodProv.Text <> "" Then
                ' The box text is given to an Int parameter and converted when the command runs,
                ' so non-numeric text fails at Fill and lands in the Catch.
                cmdGen.Parameters.Add("@Proveedor", SqlDbType.Int).Value = Me.TxtCodProv.Text
            End If

            cmdGen.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa.Trim
            ' The first character of the selected combo text is the type code compared with
            ' CompraLiquidacion. An empty combo text makes Substring throw.
            cmdGen.Parameters.Add("@Tipo", SqlDbType.NVarChar).Value = ComboTipo.Text.Trim.Substring(0, 1)
            daGen = New SqlClient.SqlDataAdapter(cmdGen)
            ' A new adapter and table are built on every call, so rows from the previous query are
            ' not merged in.
            dtGen = New DataTable
            daGen.Fill(dtGen)
            ' These three Double columns are added after the fill, so they start as DBNull in
            ' every row. CalcularIVAs is called only when the query returned at least one row.
            dtGen.Columns.Add("BaseIVA", Type.GetType("System.Double"))
            dtGen.Columns.Add("BaseISP", Type.GetType("System.Double"))
            dtGen.Columns.Add("BaseExenta", Type.GetType("System.Double"))
            If dtGen.Rows.Count > 0 Then
                CalcularIVAs()
            End If
            ' The totals boxes follow the combo's selected index, not Tipo, which only controls
            ' the grid layout above.
            If ComboTipo.SelectedIndex = 0 Or ComboTipo.SelectedIndex = 2 Then
                txtBaseIVA.Visible = True
                txtBaseISP.Visible = True
                txtBaseExenta.Visible = True
                txtTotalIVA.Visible = True
                txtTotalFactura.Visible = True
                ' Matches the total box width to the grid column whose display name is "Total
                ' Factura".
                txtTotalFactura.Width = gridGen.Splits(0).DisplayColumns("Total Factura").Width

                txtBaseIMP.Visible = False
                txtTotalIMP.Visible = False
                txtIvaIMP.Visible = False

                ' Compute returns DBNull when no row has a value, for example on an empty result,
                ' and its ToString is empty, so the box is cleared. Otherwise the sum is formatted
                ' with two decimals and thousands grouping: 1234.5 becomes 1,234.50 with the
                ' current culture's separators.
                If dtGen.Compute("SUM(BaseIVA)", "BaseIVA is not NULL").ToString.Trim = "" Then
                    txtBaseIVA.Text = ""
                Else
                    txtBaseIVA.Text = Format(Double.Parse(dtGen.Compute("SUM(BaseIVA)", "BaseIVA is not NULL").ToString), "###,##0.00")
                End If
                If dtGen.Compute("SUM(BaseISP)", "BaseISP is not NULL").ToString.Trim = "" Then
                    txtBaseISP.Text = ""
                Else
                    txtBaseISP.Text = Format(Double.Parse(dtGen.Compute("SUM(BaseISP)", "BaseISP is not NULL").ToString), "###,##0.00")
                End If
                If dtGen.Compute("SUM(BaseExenta)", "BaseExenta is not NULL").ToString.Trim = "" Then
                    txtBaseExenta.Text = ""
                Else
                    txtBaseExenta.Text = Format(Double.Parse(dtGen.Compute("SUM(BaseExenta)", "BaseExenta is not NULL").ToString), "###,##0.00")
                End If
                If dtGen.Compute("SUM(ImporteIVA)", "ImporteIVA is not NULL").ToString.Trim = "" Then
                    txtTotalIVA.Text = ""
                Else
                    txtTotalIVA.Text = Format(Double.Parse(dtGen.Compute("SUM(ImporteIVA)", "ImporteIVA is not NULL").ToString), "###,##0.00")
                End If
                If dtGen.Compute("SUM(TotalFactura)", "TotalFactura is not NULL").ToString.Trim = "" Then
                    txtTotalFactura.Text = ""
                Else
                    txtTotalFactura.Text = Format(Double.Parse(dtGen.Compute("SUM(TotalFactura)", "TotalFactura is not NULL").ToString), "###,##0.00")
                End If
            Else
                txtBaseIVA.Visible = False
                txtBaseISP.Visible = False
                txtBaseExenta.Visible = False
                txtTotalIVA.Visible = False
                txtTotalFactura.Visible = False
                txtTotalIMP.Width = gridGen.Splits(0).DisplayColumns("Total Factura").Width

                txtBaseIMP.Visible = True
                txtTotalIMP.Visible = True
                txtIvaIMP.Visible = True

                ' In the period layout the base total comes from SumaImportes, the field the grid
                ' shows as "Base Imp".
                If dtGen.Compute("SUM(SumaImportes)", "SumaImportes is not NULL").ToString.Trim = "" Then
                    txtBaseIMP.Text = ""
                Else
                    txtBaseIMP.Text = Format(Double.Parse(dtGen.Compute("SUM(SumaImportes)", "SumaImportes is not NULL").ToString), "###,##0.00")
                End If
                If dtGen.Compute("SUM(ImporteIVA)", "ImporteIVA is not NULL").ToString.Trim = "" Then
                    txtIvaIMP.Text = ""
                Else
                    txtIvaIMP.Text = Format(Double.Parse(dtGen.Compute("SUM(ImporteIVA)", "ImporteIVA is not NULL").ToString), "###,##0.00")
                End If
                If dtGen.Compute("SUM(TotalFactura)", "TotalFactura is not NULL").ToString.Trim = "" Then
                    txtTotalIMP.Text = ""
                Else
                    txtTotalIMP.Text = Format(Double.Parse(dtGen.Compute("SUM(TotalFactura)", "TotalFactura is not NULL").ToString), "###,##0.00")
                End If
            End If

            ' Binding the raw table replaces any earlier binding on both grids, including a sorted
            ' view, so rows appear in query order until a view is bound again.
            gridGen.SetDataBinding(dtGen, "", True)
            GridGen1.SetDataBinding(dtGen, "", True)

            ' Calls the row-change handler directly with no event args so that whatever it shows
            ' for the current row is refreshed after the rebind.
            GridGen1_RowColChange(GridGen1, Nothing)
        Catch ex As Exception
            ' When anything above throws before the binding step, the grids keep their previous
            ' binding and only the message is shown.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class
