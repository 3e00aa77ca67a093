' Copies every pending row of PoolComprasFacturasDatos for the current company into FacturaProv,
' and for charge or sale rows can also create a pending receipt in ReciboPagos or in Recibo, then
' flags the source row Traspasado='SI'. The single click handler loads the pending rows once and
' builds the Recibo and ReciboPagos adapters once. It then walks the rows in order, building a
' fresh FacturaProv adapter for each invoice. Rows added to dtpool and dtrenrolio stay in those
' tables across passes, and each pass writes FacturaProv, then ReciboPagos, then Recibo, and then
' sets the flag. A progress panel is shown during the loop and hidden at the end.
Imports System.Data.SqlClient

Partial Public Class FrmConsulFactuCompraEnergia
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs the whole transfer in one pass over the pending invoices. Rows whose receipt status is
    ''' empty or 'N' are written to FacturaProv and may get a receipt. Rows with any other status
    ''' are only flagged as transferred.
    ''' </summary>
    Private Sub btnOkTraspaso_Click(sender As Object, e As EventArgs) Handles btnOkTraspaso.Click
        ' Holds the FacturaProv row of the current invoice. It is refilled in every pass, so row 0
        ' is either the existing row or the one added at 442.
        Dim dtPedido As System.Data.DataTable
        ' Pending source rows returned by the selection query. The loop index walks this table
        ' from first to last.
        Dim dttraspaso As New System.Data.DataTable
        ' Working copy of ReciboPagos. Supplier receipts are appended here pass by pass and
        ' written through da1.
        Dim dtpool As New System.Data.DataTable
        ' Scratch table reused for several unrelated lookups. Before each new lookup it is set to
        ' Nothing and then replaced.
        Dim RecuperaComprasLiquidaciones As System.Data.DataTable

        ' An error in any statement below shows its message and then resumes at the next
        ' statement. Inside the loop it also marks the current invoice as failed, so that
        ' invoice's writes and its transferred flag are skipped.
        Dim FacturaConError As Boolean
        On Error GoTo Err_

        ' Any answer other than Yes leaves before anything is read or written.
        If MessageBox.Show("¿Desea Traspasar a Facturas de Proveedores las Facturas de Compra de Energía que no hayan sido traspasadas?", "Welnerio", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
            Exit Sub
        End If


        ' Only dtGen is checked here. The transfer itself does not read dtGen; it selects its own
        ' rows below.
        If dtGen Is Nothing OrElse dtGen.Rows.Count = 0 Then
            MessageBox.Show("No tiene ninguna Factura visualizada", "Welnerio")
            Exit Sub
        End If

        ' Both codes are required because their text is copied into the TipoDoc and TipoPago
        ' fields of each receipt created below.
        If txtCodDoc.Text = "" Then
            MessageBox.Show("Debe seleccionar un Tipo de Documento", "Welnerio")
            txtCodDoc.Focus()
            Exit Sub
        End If


        If txtCodPago.Text = "" Then
            MessageBox.Show("Debe seleccionar un Tipo de Pago", "Welnerio")
            txtCodPago.Focus()
            Exit Sub
        End If

        Dim SqlSelect = New SqlCommand

        SqlSelect.CommandText = "Select PoolComprasFacturasDatos.*,TablaProveedores.[Pro-raz],[Situacion_Efecto].Descripcion_Efecto as Estado from" _
                                & " ((PoolComprasFacturasDatos left join TablaProveedores on PoolComprasFacturasDatos.empresa=TablaProveedores.[pro-emp] and PoolComprasFacturasDatos.Proveedor=TablaProveedores.[pro-cod])" _
                                & " left join [ReciboPagos] on PoolComprasFacturasDatos.empresa=[ReciboPagos].codigo_empresa and PoolComprasFacturasDatos.NumeroREcibo=[ReciboPagos].Numero_recibo)" _
                                & " left join [Situacion_Efecto] on [Recibopagos].codigo_empresa=[Situacion_Efecto].codigo_empresa and [ReciboPagos].Situacion_efecto=[Situacion_Efecto].Codigo_situacion_efecto where" _
                                & " PoolComprasFacturasDatos.empresa=@Empresa and (PoolComprasFacturasDatos.Traspasado is null or PoolComprasFacturasDatos.Traspasado='NO') and PoolComprasFacturasDatos.CompraLiquidacion=@Tipo " & Mas.ToString & " "
        ' The optional date and supplier parameters are added only when their box has text. The
        ' base query names none of them, so only the text from Mas can refer to them.
        If TxtDesde.Text <> "" Then
            SqlSelect.Parameters.Add("@Fecha1", SqlDbType.DateTime).Value = CDate(TxtDesde.Text)
        End If
        If TxtHasta.Text <> "" Then
            SqlSelect.Parameters.Add("@Fecha2", SqlDbType.DateTime).Value = CDate(TxtHasta.Text)
        End If

        If TxtCodProv.Text <> "" Then
            SqlSelect.Parameters.Add("@Proveedor", SqlDbType.Int).Value = TxtCodProv.Text
        End If
        SqlSelect.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
        ' @Tipo is the first character of the trimmed combo text; for example, a selection " Xyz"
        ' gives "X".
        SqlSelect.Parameters.Add("@Tipo", SqlDbType.NVarChar).Value = ComboTipo.Text.Trim.Substring(0, 1)

        ' While the connection is closed, each Fill below opens it and closes it again.
        ' ExecuteScalar at 496 is the one call that opens it explicitly.
        SqlSelect.Connection = Datos.db

        Dim da = New System.Data.SqlClient.SqlDataAdapter(SqlSelect)

        da.Fill(dttraspaso)

        Pb1.Value = 0

        ' Centres the panel on the form. With a form 800 wide and a panel 300 wide, X = 400 - 150
        ' = 250.
        PanelInformacion.Location = New System.Drawing.Point(Me.Width / 2 - PanelInformacion.Width / 2, Me.Height / 2 - PanelInformacion.Height / 2)
        PanelInformacion.Visible = True
        PanelInformacion.BringToFront()
        PanelInformacion.Refresh()

        ' The maximum equals the row count, so the single increment per pass at 585 ends exactly
        ' at the maximum.
        Pb1.Maximum = dttraspaso.Rows.Count

        'DIM SQLINSERT 

        Dim insertBe = New SqlCommand("Select * from Recibo where codigo_empresa=0", db)

        ' The adapter on Recibo is used only to append customer receipts. Filling from this select
        ' gives dtrenrolio the Recibo columns so that NewRow can build rows for the generated
        ' insert.
        Dim daBe = New SqlDataAdapter(insertBe)

        ' The builder derives the INSERT and UPDATE from the SELECT. GetUpdateCommand needs the
        ' selected table to expose a key and raises an error otherwise.
        Dim sqlRenrolio = New SqlCommandBuilder(daBe)

        daBe.InsertCommand = sqlRenrolio.GetInsertCommand()

        daBe.UpdateCommand = sqlRenrolio.GetUpdateCommand()


        Dim dtrenrolio = New System.Data.DataTable

        ' Any rows loaded here stay Unchanged, so Update never resends them. Only rows added at
        ' 433 are inserted.
        daBe.Fill(dtrenrolio)

        ' Same arrangement for ReciboPagos: the select supplies the columns for dtpool, and da1
        ' inserts the supplier receipts added at 307.
        Dim sqlinsert = New System.Data.SqlClient.SqlCommand("Select * from ReciboPagos where codigo_empresa=0", db)

        Dim da1 = New SqlDataAdapter(sqlinsert)

        Dim SqlBuilderInsert = New SqlCommandBuilder(da1)

        da1.InsertCommand = SqlBuilderInsert.GetInsertCommand()
        da1.UpdateCommand = SqlBuilderInsert.GetUpdateCommand()
        dtpool = New DataTable

        da1.Fill(dtpool)

        'DECLARACION DE SQLDETALLEFACTURA


        Dim sqldetalle = New SqlClient.SqlCommand("SELECT * From FacturaProv " & _
                                                  "Where Empresa=@Empresa and Proveedor=@Proveedor and NumFacturA=@NumFactura and Fecha=@Fecha ", db)

        ' The company value is fixed once. The supplier, number and date values are reset at the
        ' start of every pass, before the adapter for that pass runs the command.
        sqldetalle.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa

        sqldetalle.Parameters.Add("@Proveedor", SqlDbType.Int)
        sqldetalle.Parameters.Add("@NumFactura", SqlDbType.NVarChar)
        sqldetalle.Parameters.Add("@Fecha", SqlDbType.DateTime)


        For indiceFactura = 0 To dttraspaso.Rows.Count - 1
            ' Cleared in every pass, so an error before the loop or in an earlier invoice never
            ' blocks the writes of the current one.
            FacturaConError = False

            ' The index is zero-based, so with 5 rows the label reads "0 de 5" for the first
            ' invoice and "4 de 5" for the last.
            LabelProgreso.Text = indiceFactura & " de " & dttraspaso.Rows.Count

            LabelProgreso.Refresh()


            sqldetalle.Parameters("@Proveedor").Value = dttraspaso.Rows(indiceFactura).Item("Proveedor")
            sqldetalle.Parameters("@NumFactura").Value = dttraspaso.Rows(indiceFactura).Item("NumeroFactura")
            sqldetalle.Parameters("@Fecha").Value = dttraspaso.Rows(indiceFactura).Item("FechaFactura")

            ' A new adapter and builder are made for each invoice. The generated INSERT or UPDATE
            ' then matches whichever row dtPedido ends up holding.
            Dim daDetalle = New SqlClient.SqlDataAdapter(sqldetalle)
            Dim sqldetallebuilder = New SqlClient.SqlCommandBuilder(daDetalle)
            daDetalle.InsertCommand = sqldetallebuilder.GetInsertCommand()
            daDetalle.UpdateCommand = sqldetallebuilder.GetUpdateCommand()
            dtPedido = New System.Data.DataTable
            daDetalle.Fill(dtPedido)
            ' Customer code used for sale receipts and for FacturaProv.CodigoCliente. It stays 0
            ' when no mapping matches.
            Dim codigo As Long = 0

            ' Only the first row of the mapping table is used. The invoice supplier is compared
            ' with the four supplier columns in order, and the first match picks the paired
            ' customer column. For example, if the supplier equals MEFFPROVEEDOR but not
            ' OMIEPROVEEDOR, codigo becomes MEFFCLIENTE. A supplier matching none of them leaves
            ' codigo at 0.
            Dim sqlClientes = New SqlCommand("SELECT * FROM POOLRELACIONCUENTAS WHERE EMPRESA=@Empresa", db)
            sqlClientes.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim daClientes As New SqlDataAdapter(sqlClientes)
            Dim dtClientes As New DataTable
            daClientes.Fill(dtClientes)
            If dtClientes.Rows.Count <> 0 Then
                If dtClientes.Rows(0)("OMIEPROVEEDOR") = dttraspaso.Rows(indiceFactura)("PROVEEDOR") Then
                    codigo = dtClientes.Rows(0)("OMIECLIENTE")
                Else
                    If dtClientes.Rows(0)("MEFFPROVEEDOR") = dttraspaso.Rows(indiceFactura)("PROVEEDOR") Then
                        codigo = dtClientes.Rows(0)("MEFFCLIENTE")
                    Else
                        If dtClientes.Rows(0)("OMELPROVEEDOR") = dttraspaso.Rows(indiceFactura)("PROVEEDOR") Then
                            codigo = dtClientes.Rows(0)("OMELCLIENTE")
                        Else
                            If dtClientes.Rows(0)("CNMCPROVEEDOR") = dttraspaso.Rows(indiceFactura)("PROVEEDOR") Then
                                codigo = dtClientes.Rows(0)("CNMCCLIENTE")
                            End If
                        End If
                    End If
                End If
            End If


            ' An empty Estado (no receipt or no status) or 'N' means the invoice still has to be
            ' processed. Any other status sends the row to the Else at 573, which only flags it.
            If dttraspaso.Rows(indiceFactura).Item("Estado") Is System.DBNull.Value OrElse dttraspaso.Rows(indiceFactura).Item("Estado") = "N" Then


                ' Looks for an existing FacturaProv row for this invoice. A non-empty result
                ' prevents a second receipt from being created in both branches below.
                Dim sqlRecupera = New SqlClient.SqlCommand("Select * from FacturaProv where empresa=@Empresa and Proveedor=@Proveedor and NumFactura=@NumFactura and Fecha=@Fecha", db)
                sqlRecupera.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                sqlRecupera.Parameters.Add("@Proveedor", SqlDbType.Int).Value = dttraspaso.Rows(indiceFactura).Item("Proveedor")
                sqlRecupera.Parameters.Add("@NumFactura", SqlDbType.NVarChar).Value = dttraspaso.Rows(indiceFactura).Item("NumeroFactura").ToString
                ' Here the date is passed as text in dd/MM/yyyy form, while the same key at 130 is
                ' passed as a DateTime.
                sqlRecupera.Parameters.Add("@Fecha", SqlDbType.NVarChar).Value = Format(dttraspaso.Rows(indiceFactura).Item("FechaFactura"), "dd/MM/yyyy")

                Dim dasqlRecupera = New SqlClient.SqlDataAdapter(sqlRecupera)

                RecuperaComprasLiquidaciones = New System.Data.DataTable

                dasqlRecupera.Fill(RecuperaComprasLiquidaciones)

                ' Supplier receipts are made for CargoAbono null or 'C', and also for 'V' when
                ' ChkVentasPagos is ticked. A 'V' row with the box clear goes to the Else and
                ' becomes a customer receipt. Any other value creates no receipt, but it still
                ' reaches FacturaProv below.
                If (dttraspaso.Rows(indiceFactura).Item("CargoAbono") Is System.DBNull.Value OrElse dttraspaso.Rows(indiceFactura).Item("CargoAbono") = "C") OrElse (dttraspaso.Rows(indiceFactura).Item("CargoAbono") = "V" AndAlso ChkVentasPagos.Checked = True) Then

                    If RecuperaComprasLiquidaciones.Rows.Count = 0 Then

                        RecuperaComprasLiquidaciones = Nothing

                        ' Next number is the highest existing ReciboPagos number for the company
                        ' plus one; for example, a highest of 120 gives 121. This relies on
                        ' da1.Update at 560 having already written the previous pass's receipt, so
                        ' two invoices in one run never get the same number.
                        sqlRecupera = New SqlCommand("select max(numero_recibo) as Maximo from recibopagos where Codigo_Empresa=@Empresa ", Datos.db)
                        sqlRecupera.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa

                        dasqlRecupera = New SqlDataAdapter(sqlRecupera)

                        RecuperaComprasLiquidaciones = New DataTable

                        dasqlRecupera.Fill(RecuperaComprasLiquidaciones)

                        Dim Recibo As Integer
                        ' No receipts yet for the company yields a DBNull maximum, and numbering
                        ' starts at 1.
                        If Not IsDBNull(RecuperaComprasLiquidaciones.Rows(0).Item("Maximo")) Then
                            Recibo = RecuperaComprasLiquidaciones.Rows(0).Item("Maximo") + 1
                        Else
                            Recibo = 1
                        End If



                        RecuperaComprasLiquidaciones = Nothing



                        With dtpool
                            Dim drnew As DataRow
                            drnew = dtpool.NewRow
                            drnew("CODIGO_EMPRESA") = Datos.CodigoEmpresa
                            ' The new receipt gets status PE, remittance 0, and empty payment
                            ' medium and remarks.
                            drnew("NUMERO_RECIBO") = Recibo

                            drnew("CODIGO_PROVEEDOR") = dttraspaso.Rows(indiceFactura).Item("Proveedor")

                            drnew("CODIGO_FACTURA") = dttraspaso.Rows(indiceFactura).Item("NumeroFactura")
                            drnew("FECHA_FACTURA") = dttraspaso.Rows(indiceFactura).Item("FechaFactura")
                            drnew("Remesa") = 0
                            drnew("SITUACION_EFECTO") = "PE"
                            drnew("SITUACION_LISTADO") = "NO"
                            drnew("MEDIO_PAGO") = ""
                            drnew("OBSERVACIONES") = ""
                            drnew("TEXTO") = " "
                            ' Sales routed through the supplier path are stored with a negative
                            ' amount; for example, a TotalFactura of 150.00 becomes an IMPORTE of
                            ' -150.00.
                            Dim Negativo As Integer = 1
                            If dttraspaso.Rows(indiceFactura).Item("CargoAbono") = "V" AndAlso ChkVentasPagos.Checked = True Then
                                Negativo = -1
                            End If
                            drnew("IMPORTE") = dttraspaso.Rows(indiceFactura).Item("TotalFactura") * Negativo

                            If txtCodDoc.Text <> "" Then
                                drnew("TipoDoc") = txtCodDoc.Text
                            Else
                                drnew("TipoDoc") = DBNull.Value
                            End If

                            If txtCodPago.Text <> "" Then
                                drnew("TipoPago") = txtCodPago.Text
                            Else
                                drnew("TipoPago") = ""

                            End If
                            ' TipoFactura 'O' is written on every receipt and on FacturaProv by
                            ' this handler.
                            drnew("TipoFactura") = "O"


                            ' Copies the supplier's name, bank data and payment method onto the
                            ' receipt. If the supplier is not found, those columns stay DBNull,
                            ' and the payment method branch at 301 applies.
                            sqlRecupera = New SqlCommand("Select [pro-pag],[pro-raz],[PRO-BANCOPAGO],[PRO-SUCURSAL],[PRO-CODIGOCUENTA],[pro-bancoproveedor],[pro-cuentaproveedor] from TablaProveedores where [pro-emp]=@Empresa and [pro-cod]=@Proveedor", db)
                            sqlRecupera.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                            sqlRecupera.Parameters.Add("@Proveedor", SqlDbType.Int).Value = dttraspaso.Rows(indiceFactura).Item("Proveedor")

                            dasqlRecupera = New SqlDataAdapter(sqlRecupera)

                            RecuperaComprasLiquidaciones = New DataTable

                            dasqlRecupera.Fill(RecuperaComprasLiquidaciones)

                            If RecuperaComprasLiquidaciones.Rows.Count <> 0 Then
                                drnew("nomproveedor") = RecuperaComprasLiquidaciones.Rows(0).Item("pro-raz")

                                drnew("BancoProveedor") = RecuperaComprasLiquidaciones.Rows(0).Item("pro-bancoproveedor")

                                drnew("CuentaProveedor") = RecuperaComprasLiquidaciones.Rows(0).Item("pro-cuentaproveedor")

                                drnew("Codigo_Banco_Domiciliado") = RecuperaComprasLiquidaciones.Rows(0).Item("PRO-BANCOPAGO")

                                drnew("Codigo_Sucursal_domiciliado") = RecuperaComprasLiquidaciones.Rows(0).Item("PRO-SUCURSAL")

                                drnew("Clave_Oficial_bancaria") = RecuperaComprasLiquidaciones.Rows(0).Item("PRO-CODIGOCUENTA")

                                drnew("FORMA_DE_PAGO") = RecuperaComprasLiquidaciones.Rows(0).Item("pro-pag")



                            End If


                            RecuperaComprasLiquidaciones = Nothing

                            ' When the supplier has a payment method, its Tablafpago row, if it
                            ' exists, replaces TipoDoc with Fpa-doc. Every branch sets the due
                            ' date to the invoice date itself.
                            If Not IsDBNull(drnew("Forma_de_pago")) Then
                                sqlRecupera = New SqlCommand("Select * from Tablafpago where [fpa-emp]=@Empresa and [fpa-cod]=@FormaPago", db)
                                sqlRecupera.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                                sqlRecupera.Parameters.Add("@FormaPago", SqlDbType.Int).Value = drnew("Forma_de_pago")

                                dasqlRecupera = New SqlDataAdapter(sqlRecupera)

                                RecuperaComprasLiquidaciones = New DataTable

                                dasqlRecupera.Fill(RecuperaComprasLiquidaciones)

                                If RecuperaComprasLiquidaciones.Rows.Count <> 0 Then
                                    drnew("Tipodoc") = RecuperaComprasLiquidaciones.Rows(0).Item("Fpa-doc")

                                    If Not IsDBNull(RecuperaComprasLiquidaciones.Rows(0).Item("fpa-vto")) Then
                                        drnew("FECHA_VENCIMIENTO") = dttraspaso.Rows(indiceFactura).Item("FechaFactura")
                                    Else
                                        drnew("Fecha_Vencimiento") = dttraspaso.Rows(indiceFactura).Item("FechaFactura")
                                    End If
                                Else
                                    drnew("Fecha_Vencimiento") = dttraspaso.Rows(indiceFactura).Item("FechaFactura")
                                End If
                                RecuperaComprasLiquidaciones = Nothing

                            Else
                                drnew("Fecha_Vencimiento") = dttraspaso.Rows(indiceFactura).Item("FechaFactura")
                            End If

                            drnew("CIF") = ""

                            ' TipoPago is set again here from the box. The row is only staged in
                            ' dtpool; it reaches the database at 560.
                            drnew("TipoPago") = txtCodPago.Text
                            dtpool.Rows.Add(drnew)

                        End With

                    End If

                Else
                    ' Customer receipts in Recibo are only made for 'V' rows that reached this
                    ' branch, that is, with ChkVentasPagos clear.
                    If dttraspaso.Rows(indiceFactura).Item("CargoAbono") = "V" Then
                        ' This table still holds the FacturaProv lookup from 177, because nothing
                        ' reassigns it on this path. An invoice already present in FacturaProv
                        ' gets no receipt.
                        If RecuperaComprasLiquidaciones.Rows.Count = 0 Then

                            RecuperaComprasLiquidaciones = Nothing

                            ' Customer receipts use their own series of nine-digit numbers
                            ' beginning with 9944. A highest of 994400057 gives 994400058, and an
                            ' empty series starts at 994400001.
                            sqlRecupera = New SqlCommand("select max(numero_recibo) as Maximo from recibo where Codigo_Empresa=@Empresa and Numero_Recibo like '9944%'  and len(Numero_Recibo)=9", db)
                            sqlRecupera.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa

                            dasqlRecupera = New SqlDataAdapter(sqlRecupera)

                            RecuperaComprasLiquidaciones = New DataTable

                            dasqlRecupera.Fill(RecuperaComprasLiquidaciones)

                            Dim Recibo As Integer
                            If Not IsDBNull(RecuperaComprasLiquidaciones.Rows(0).Item("Maximo")) Then
                                Recibo = RecuperaComprasLiquidaciones.Rows(0).Item("Maximo") + 1
                            Else
                                Recibo = 994400001
                            End If



                            RecuperaComprasLiquidaciones = Nothing


                            With dtrenrolio
                                Dim drnew As DataRow
                                drnew = dtrenrolio.NewRow
                                drnew("CODIGO_EMPRESA") = Datos.CodigoEmpresa
                                drnew("NUMERO_RECIBO") = Recibo

                                ' codigo comes from the mapping at 145 and is 0 when the supplier
                                ' matched none of the four columns.
                                drnew("CODIGO_CLIENTE") = codigo

                                ' For TIPOENERGIA 'F' the invoice code is the
                                ' DevuelveParteNumerica result for NumeroFactura. Otherwise, the
                                ' Serie value is placed in front of that result.
                                If dttraspaso.Rows(indiceFactura).Item("TIPOENERGIA") = "F" Then
                                    drnew("CODIGO_FACTURA") = Datos.DevuelveParteNumerica(dttraspaso.Rows(indiceFactura).Item("NumeroFactura").ToString)
                                Else


                                    drnew("CODIGO_FACTURA") = dttraspaso.Rows(indiceFactura).Item("Serie") & Datos.DevuelveParteNumerica(dttraspaso.Rows(indiceFactura).Item("NumeroFactura").ToString)
                                End If

                                drnew("FECHA_FACTURA") = dttraspaso.Rows(indiceFactura).Item("FechaFactura")
                                drnew("Codigo_Remesa") = 0
                                drnew("SITUACION_EFECTO") = "PE"
                                drnew("SITUACION_LISTADO") = "NO"
                                drnew("MEDIO_PAGO") = ""
                                drnew("OBSERVACIONES") = ""
                                drnew("TEXTO") = " "

                                ' Unlike the supplier path, the amount is kept positive here.
                                drnew("IMPORTE") = dttraspaso.Rows(indiceFactura).Item("TotalFactura")

                                If txtCodDoc.Text <> "" Then
                                    drnew("TipoDoc") = txtCodDoc.Text
                                Else
                                    drnew("TipoDoc") = DBNull.Value
                                End If

                                drnew("TipoCobro") = "CO"

                                drnew("TipoFactura") = "O"


                                ' Bank data and payment method come from the customer record for
                                ' codigo. A customer that is not found leaves them DBNull, and the
                                ' due date falls back to the invoice date.
                                sqlRecupera = New SqlCommand("Select [cli-pag],[cli-raz],[cli-BAN],[cli-age],[cli-CTA],[cli-codcon] from TablaClientes where [cli-emp]=@Empresa and [cli-cli]=@Cliente", db)
                                sqlRecupera.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                                sqlRecupera.Parameters.Add("@Cliente", SqlDbType.BigInt).Value = codigo

                                dasqlRecupera = New SqlDataAdapter(sqlRecupera)

                                RecuperaComprasLiquidaciones = New DataTable

                                dasqlRecupera.Fill(RecuperaComprasLiquidaciones)

                                If RecuperaComprasLiquidaciones.Rows.Count <> 0 Then

                                    drnew("Codigo_Banco_Domiciliado") = RecuperaComprasLiquidaciones.Rows(0).Item("cli-ban")

                                    drnew("Codigo_Banco_Domiciliado") = RecuperaComprasLiquidaciones.Rows(0).Item("cli-ban")

                                    drnew("Codigo_Sucursal_domiciliado") = RecuperaComprasLiquidaciones.Rows(0).Item("cli-age")

                                    drnew("Clave_Oficial_bancaria") = RecuperaComprasLiquidaciones.Rows(0).Item("cli-cta")

                                    drnew("FORMA_DE_PAGO") = RecuperaComprasLiquidaciones.Rows(0).Item("cli-pag")


                                End If


                                RecuperaComprasLiquidaciones = Nothing

                                ' Same payment-method rule as at 276: Fpa-doc replaces TipoDoc,
                                ' and the due date is always the invoice date.
                                If Not IsDBNull(drnew("Forma_de_pago")) Then
                                    sqlRecupera = New SqlCommand("Select * from Tablafpago where [fpa-emp]=@Empresa and [fpa-cod]=@FormaPago", db)
                                    sqlRecupera.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                                    sqlRecupera.Parameters.Add("@FormaPago", SqlDbType.Int).Value = drnew("Forma_de_pago")

                                    dasqlRecupera = New SqlDataAdapter(sqlRecupera)

                                    RecuperaComprasLiquidaciones = New DataTable

                                    dasqlRecupera.Fill(RecuperaComprasLiquidaciones)

                                    If RecuperaComprasLiquidaciones.Rows.Count <> 0 Then
                                        drnew("Tipodoc") = RecuperaComprasLiquidaciones.Rows(0).Item("Fpa-doc")
                                        If Not IsDBNull(RecuperaComprasLiquidaciones.Rows(0).Item("fpa-vto")) Then
                                            drnew("FECHA_VENCIMIENTO") = dttraspaso.Rows(indiceFactura).Item("FechaFactura")
                                        Else
                                            drnew("Fecha_Vencimiento") = dttraspaso.Rows(indiceFactura).Item("FechaFactura")
                                        End If
                                    Else
                                        drnew("Fecha_Vencimiento") = dttraspaso.Rows(indiceFactura).Item("FechaFactura")
                                    End If
                                    RecuperaComprasLiquidaciones = Nothing

                                Else
                                    drnew("Fecha_Vencimiento") = dttraspaso.Rows(indiceFactura).Item("FechaFactura")
                                End If


                                ' Staged only. daBe.Update at 562 sends it in this same pass, so
                                ' the next pass's maximum at 319 includes it.
                                dtrenrolio.Rows.Add(drnew)

                            End With

                        End If
                    End If

                End If

                ' No FacturaProv row for this key means a new one is added and later inserted. An
                ' existing row is overwritten with the values below and later updated.
                If dtPedido.Rows.Count = 0 Then
                    Dim drNew As DataRow
                    drNew = dtPedido.NewRow
                    drNew("empresa") = Datos.CodigoEmpresa
                    drNew("proveedor") = dttraspaso.Rows(indiceFactura).Item("Proveedor")
                    drNew("NumFactura") = dttraspaso.Rows(indiceFactura).Item("NumeroFactura")
                    drNew("Fecha") = dttraspaso.Rows(indiceFactura).Item("FechaFactura")
                    dtPedido.Rows.Add(drNew)
                End If

                ' Refreshes the supplier's tax id, bank data and payment method on the FacturaProv
                ' row. This also happens when the row already existed.
                sqlRecupera = New SqlCommand("Select [pro-pag],[pro-cif],[pro-raz],[PRO-BANCOPAGO],[PRO-SUCURSAL],[PRO-CODIGOCUENTA],[pro-bancoproveedor],[pro-cuentaproveedor] from TablaProveedores where [pro-emp]=@Empresa and [pro-cod]=@Proveedor", db)
                sqlRecupera.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                sqlRecupera.Parameters.Add("@Proveedor", SqlDbType.Int).Value = dttraspaso.Rows(indiceFactura).Item("Proveedor")

                dasqlRecupera = New SqlDataAdapter(sqlRecupera)

                RecuperaComprasLiquidaciones = New DataTable

                dasqlRecupera.Fill(RecuperaComprasLiquidaciones)

                If RecuperaComprasLiquidaciones.Rows.Count <> 0 Then
                    dtPedido.Rows(0).Item("cif") = RecuperaComprasLiquidaciones.Rows(0).Item("pro-cif")

                    dtPedido.Rows(0).Item("BancoProveedor") = RecuperaComprasLiquidaciones.Rows(0).Item("pro-bancoproveedor")


                    dtPedido.Rows(0).Item("CuentaProveedor") = RecuperaComprasLiquidaciones.Rows(0).Item("pro-cuentaproveedor")

                    dtPedido.Rows(0).Item("BancoPago") = RecuperaComprasLiquidaciones.Rows(0).Item("PRO-BANCOPAGO")

                    dtPedido.Rows(0).Item("Sucursal") = RecuperaComprasLiquidaciones.Rows(0).Item("PRO-SUCURSAL")

                    dtPedido.Rows(0).Item("CodigoCuenta") = RecuperaComprasLiquidaciones.Rows(0).Item("PRO-CODIGOCUENTA")

                    dtPedido.Rows(0).Item("Fpago") = RecuperaComprasLiquidaciones.Rows(0).Item("pro-pag")
                End If


                RecuperaComprasLiquidaciones = Nothing

                ' Stamps the moment of this transfer on every invoice written, new or updated.
                dtPedido.Rows(0).Item("FechaTraspaso") = Now

                Dim SqlVencimiento As SqlCommand

                ' Days from invoice date to due date. It stays 0 when the invoice has no
                ' FormaPago.
                Dim vencimiento As Integer = 0

                If Not dttraspaso.Rows(indiceFactura).Item("FormaPago") Is DBNull.Value Then

                    SqlVencimiento = New SqlCommand("select isnull([fpa-vto],0)  as Vencimiento from tablafpago where [fpa-emp]=@empresa and [fpa-cod]=@codpago", db)
                    SqlVencimiento.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                    SqlVencimiento.Parameters.Add("@codpago", SqlDbType.Int).Value = dttraspaso.Rows(indiceFactura).Item("FormaPago")

                    ' ExecuteScalar, unlike the adapters, needs an open connection. The connection
                    ' is left open after this call.
                    If db.State <> ConnectionState.Open Then db.Open()

                    ' isnull turns a null fpa-vto into 0. A FormaPago with no Tablafpago row makes
                    ' ExecuteScalar return Nothing, which also converts to 0.
                    vencimiento = SqlVencimiento.ExecuteScalar()


                End If

                ' The due date is the invoice date plus the days; for example, an fpa-vto of 30
                ' puts vcto1 thirty days after FechaFactura.
                dtPedido.Rows(0).Item("vcto1") = (DateTime.Parse(dttraspaso.Rows(indiceFactura).Item("FechaFactura")).AddDays(vencimiento))
                dtPedido.Rows(0).Item("importe1") = (dttraspaso.Rows(indiceFactura).Item("TotalFactura"))
                dtPedido.Rows(0).Item("CA") = (dttraspaso.Rows(indiceFactura).Item("CargoAbono"))
                dtPedido.Rows(0).Item("EF") = (dttraspaso.Rows(indiceFactura).Item("TipoEnergia"))


                ' The three VAT bands are copied one for one: base, rate and VAT amount.
                dtPedido.Rows(0).Item("Base1") = (dttraspaso.Rows(indiceFactura).Item("Base1"))
                dtPedido.Rows(0).Item("iva1") = (dttraspaso.Rows(indiceFactura).Item("PorcentajeIva1"))
                dtPedido.Rows(0).Item("ImporteIva1") = (dttraspaso.Rows(indiceFactura).Item("ImporteIva1"))

                dtPedido.Rows(0).Item("Base2") = (dttraspaso.Rows(indiceFactura).Item("Base2"))
                dtPedido.Rows(0).Item("iva2") = (dttraspaso.Rows(indiceFactura).Item("PorcentajeIva2"))
                dtPedido.Rows(0).Item("ImporteIva2") = (dttraspaso.Rows(indiceFactura).Item("ImporteIva2"))

                dtPedido.Rows(0).Item("Base3") = (dttraspaso.Rows(indiceFactura).Item("Base3"))
                dtPedido.Rows(0).Item("iva3") = (dttraspaso.Rows(indiceFactura).Item("PorcentajeIva3"))
                dtPedido.Rows(0).Item("ImporteIva3") = (dttraspaso.Rows(indiceFactura).Item("ImporteIva3"))


                dtPedido.Rows(0).Item("total") = (dttraspaso.Rows(indiceFactura).Item("TotalFactura"))
                dtPedido.Rows(0).Item("Total") = (dttraspaso.Rows(indiceFactura).Item("TotalFactura"))
                ' Every invoice written by this handler is marked as paid.
                dtPedido.Rows(0).Item("Pagado") = "SI"
                dtPedido.Rows(0).Item("CA") = (dttraspaso.Rows(indiceFactura).Item("CARGOABONO"))
                dtPedido.Rows(0).Item("EF") = (dttraspaso.Rows(indiceFactura).Item("TIPOENERGIA"))
                dtPedido.Rows(0).Item("TipoFactura") = "O"
                ' Each band's ISP flag becomes 1 only for the text "S". DBNull turns into an empty
                ' string through ToString and gives 0.
                dtPedido.Rows(0).Item("Intra1") = IIf(dttraspaso.Rows(indiceFactura).Item("ISP1").ToString = "S", 1, 0)
                dtPedido.Rows(0).Item("Intra2") = IIf(dttraspaso.Rows(indiceFactura).Item("ISP2").ToString = "S", 1, 0)
                dtPedido.Rows(0).Item("Intra3") = IIf(dttraspaso.Rows(indiceFactura).Item("ISP3").ToString = "S", 1, 0)

                Dim sqldetallefacturalineas As SqlCommand
                ' Sums the invoice lines per accounting code and drops codes whose total is zero.
                sqldetallefacturalineas = New SqlCommand("SELECT CODIGOCONTABLE, SUM(IMPORTE) AS IMPORTE FROM POOLCOMPRASFACTURASLINEAS WHERE EMPRESA=@EMPRESA AND PROVEEDOR=@PROVEEDOR AND SERIE=@SERIE AND NUMEROFACTURA=@NUMEROFACTURA GROUP BY CODIGOCONTABLE HAVING SUM(IMPORTE) <> 0", db)

                sqldetallefacturalineas.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                sqldetallefacturalineas.Parameters.Add("@PROVEEDOR", SqlDbType.Int).Value = dttraspaso.Rows(indiceFactura).Item("PROVEEDOR")
                sqldetallefacturalineas.Parameters.Add("@SERIE", SqlDbType.NVarChar).Value = dttraspaso.Rows(indiceFactura).Item("SERIE")
                sqldetallefacturalineas.Parameters.Add("@NUMEROFACTURA", SqlDbType.NVarChar).Value = dttraspaso.Rows(indiceFactura).Item("NUMEROFACTURA")

                Dim dadetallefacturalineas = New SqlDataAdapter(sqldetallefacturalineas)
                Dim dtdetallefacturalineas As New DataTable

                dadetallefacturalineas.Fill(dtdetallefacturalineas)

                ' The i-th account group goes to CuentaN and ImporteCuentaN with N = i + 1; three
                ' groups fill Cuenta1 to Cuenta3. A group with no matching column raises an error,
                ' which marks the invoice as failed.
                For i = 0 To dtdetallefacturalineas.Rows.Count - 1

                    dtPedido.Rows(0).Item("Cuenta" & i + 1) = dtdetallefacturalineas.Rows(i).Item("CODIGOCONTABLE")
                    dtPedido.Rows(0).Item("ImporteCuenta" & i + 1) = dtdetallefacturalineas.Rows(i).Item("IMPORTE")
                Next

                ' A customer code of 0 is stored as NULL instead of 0.
                If codigo = 0 Then
                    dtPedido.Rows(0).Item("CodigoCliente") = DBNull.Value
                Else
                    dtPedido.Rows(0).Item("CodigoCliente") = codigo
                End If


                ' FacturaProv is written first. If it fails, FacturaConError is set, and the
                ' receipt writes and the flag that follow are skipped for this invoice.
                If Not FacturaConError Then daDetalle.Update(dtPedido)
                ' dtpool and dtrenrolio keep their rows across passes. After a successful Update
                ' the adapter accepts the changes, so each later Update inserts only the rows
                ' added in the current pass. A failed invoice's rows are dropped below instead.
                If Not FacturaConError Then da1.Update(dtpool)
                'GUARDA INSERTO DE RENROLIO
                If Not FacturaConError Then daBe.Update(dtrenrolio)
                ' The invoice is flagged 'SI' only after its supplier invoice and receipt tables
                ' have been sent without error. Later runs select only rows whose Traspasado is
                ' null or 'NO', so a flagged invoice is never picked up again and a failed one is.
                Dim SqlUpdatealbaranes = New SqlCommand("update PoolComprasFacturasDatos set Traspasado='SI' where empresa=@Empresa and Proveedor=@Proveedor and Serie=@Serie and NumeroFactura=@NumeroFactura", db)
                ' The flag matches the source row by company, supplier, series and number.
                SqlUpdatealbaranes.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                SqlUpdatealbaranes.Parameters.Add("@Proveedor", SqlDbType.Int).Value = dttraspaso.Rows(indiceFactura).Item("Proveedor")
                SqlUpdatealbaranes.Parameters.Add("@Serie", SqlDbType.NVarChar).Value = dttraspaso.Rows(indiceFactura).Item("Serie").ToString
                SqlUpdatealbaranes.Parameters.Add("@NumeroFactura", SqlDbType.NVarChar).Value = dttraspaso.Rows(indiceFactura).Item("NumeroFactura").ToString
                ' ExecuteNonQuery works here because the connection was opened at 494, or was
                ' already open.
                If Not FacturaConError Then SqlUpdatealbaranes.ExecuteNonQuery()
                ' Both statements after Then are conditional. Rejecting changes drops the unsent
                ' receipt rows so that later passes do not retry them. Writes that succeeded
                ' earlier in the pass stay in the database, and the invoice remains unflagged. On
                ' a later run its FacturaProv row is found, so it is updated, and no second
                ' receipt is created.
                If FacturaConError Then dtpool.RejectChanges() : dtrenrolio.RejectChanges()
            Else
                ' Invoices whose receipt already has a status other than 'N' are only flagged,
                ' with no FacturaProv write and no receipt.
                RecuperaComprasLiquidaciones = Nothing

                Dim SqlUpdatealbaranes = New SqlCommand("update PoolComprasFacturasDatos set Traspasado='SI' where empresa=@Empresa and Proveedor=@Proveedor and Serie=@Serie and NumeroFactura=@NumeroFactura", db)
                SqlUpdatealbaranes.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                SqlUpdatealbaranes.Parameters.Add("@Proveedor", SqlDbType.Int).Value = dttraspaso.Rows(indiceFactura).Item("Proveedor")
                SqlUpdatealbaranes.Parameters.Add("@Serie", SqlDbType.NVarChar).Value = dttraspaso.Rows(indiceFactura).Item("Serie").ToString
                SqlUpdatealbaranes.Parameters.Add("@NumeroFactura", SqlDbType.NVarChar).Value = dttraspaso.Rows(indiceFactura).Item("NumeroFactura").ToString
                ' This flag is written without checking FacturaConError.
                SqlUpdatealbaranes.ExecuteNonQuery()

            End If

            ' One step per invoice, whether it was transferred, flagged only, or failed.
            Pb1.Value += 1

            Pb1.Refresh()
        Next

        MsgBox("Proceso Terminado")

        ' Reloads the form's data after the transfer, before the panels are hidden.
        Mostrardatos()
        PanelTraspaso.Visible = False
        PanelInformacion.Visible = False
        ' Keeps the normal path from falling into the handler below.
        Exit Sub
Err_:
        ' Shows the error, marks the current invoice as failed, and continues with the statement
        ' after the one that raised the error.
        MsgBox(Err.Description)
        FacturaConError = True
        Resume Next
    End Sub

End Class
