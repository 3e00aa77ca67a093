' Saves a purchase invoice header from the form's fields into dtDatos, writes it through daDatos,
' then rewrites the invoice's concept lines in PoolComprasFacturasLineas from the concepts grid.
' Concepts are staged in a SQL table whose name is held in TablaConceptos. CrearTemporalConceptos
' drops and recreates that table, ComboTipo_SelectedIndexChanged refills it from
' PoolCompraEnergiaConceptos for the chosen type, and MostrarConceptos reads it back into
' dtConceptos bound to GridConceptos. The save handler depends on shared form state: Alta to
' choose new or edit, dtMover and iMover for the navigation position, the open connection db, and
' the Cmd field, which is reused from step to step. After a new invoice the form is reset for
' another entry that keeps the supplier, series and payment; after an edit it is reloaded and
' locked.
Imports IxveVex.Datos

Partial Public Class FrmFactuCompraPool
    Inherits Form

    ''' <summary>
    ''' Runs validation, a duplicate check, filling of the header row, the header save, the line
    ''' inserts and the form reset, in that order. Any exception shows its message and ends the
    ''' handler. Steps that already ran against the database stay applied, because this handler does
    ''' not roll them back.
    ''' </summary>
    Private Sub Guardar_Click(sender As Object, e As EventArgs) Handles Guardar.Click
        Try

            ' These checks only test for empty text, so whitespace passes. The supplier code must
            ' also be numeric, because Integer.Parse at the duplicate lookup throws on anything
            ' else and control goes to the catch.
            If TxtCodProv.Text = "" Then
                MessageBox.Show("Debe seleccionar un Proveedor", "Welnerio")
                TxtCodProv.Focus()
                Exit Sub
            End If

            If TxtSerie.Text = "" Then
                MessageBox.Show("Debe introducir una Serie", "Welnerio")
                TxtSerie.Focus()
                Exit Sub
            End If

            If TxtFactura.Text = "" Then
                MessageBox.Show("Debe introducir una Factura", "Welnerio")
                TxtFactura.Focus()
                Exit Sub
            End If
            Dim dRow As DataRow

            ' The duplicate lookup is needed on every new invoice. On an edit it runs only when a
            ' key field differs from the current navigation row. Series and number are compared
            ' without case and the supplier as exact text, so changing series "a" to "A" skips the
            ' lookup.
            Dim bBuscar As Boolean
            If Alta Then
                bBuscar = True
            Else
                If dtMover.Rows(iMover)("Proveedor").ToString <> TxtCodProv.Text Or dtMover.Rows(iMover)("Serie").ToString.ToUpper <> TxtSerie.Text.ToUpper Or dtMover.Rows(iMover)("NumeroFactura").ToString.ToUpper <> TxtFactura.Text.ToUpper Then
                    bBuscar = True
                End If
            End If
            If bBuscar = True Then
                ' Any row found for the same company, supplier, series and number aborts the save.
                ' The invoice number is then selected so the user can retype it.
                CmdAux = New SqlClient.SqlCommand("Select Empresa FROM PoolComprasFacturasDatos where empresa=@empresa and Proveedor=@proveedor and Serie=@serie and NumeroFactura=@numerofactura", db)
                CmdAux.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                CmdAux.Parameters.Add("@proveedor", SqlDbType.Int).Value = Integer.Parse(TxtCodProv.Text)
                CmdAux.Parameters.Add("@serie", SqlDbType.NVarChar).Value = TxtSerie.Text
                CmdAux.Parameters.Add("@NumeroFactura", SqlDbType.NVarChar).Value = TxtFactura.Text
                daAux = New SqlClient.SqlDataAdapter(CmdAux)
                dtAux = New DataTable
                daAux.Fill(dtAux)
                If dtAux.Rows.Count <> 0 Then
                    CmdAux = Nothing
                    daAux = Nothing
                    dtAux = Nothing
                    MessageBox.Show("Los datos ya Existen")
                    TxtFactura.Focus()
                    TxtFactura.SelectionStart = 0
                    TxtFactura.SelectionLength = Len(TxtFactura.Text)
                    Exit Sub


                End If
                ' The shared auxiliary objects are cleared on both the duplicate path and the
                ' normal path.
                CmdAux = Nothing
                daAux = Nothing
                dtAux = Nothing
            End If

            ' i becomes the index in dtDatos of the row to fill. In new mode the row is appended
            ' and the loop finds it by matching the key as text. For example, with two loaded rows
            ' and no earlier match, i ends at 2.
            Dim i As Integer
            i = 0
            If Alta Then
                ' Only the key columns are set before Rows.Add. Every other column is filled
                ' through Rows(i) below, in both modes.
                dRow = dtDatos.NewRow
                dRow("Empresa") = CodigoEmpresa
                dRow("Proveedor") = TxtCodProv.Text
                dRow("Serie") = TxtSerie.Text
                dRow("NumeroFactura") = TxtFactura.Text
                dtDatos.Rows.Add(dRow)
                For Each dRow In dtDatos.Rows
                    If dRow("proveedor").ToString = TxtCodProv.Text And dRow("Serie").ToString = TxtSerie.Text And dRow("Proveedor").ToString = TxtCodProv.Text And dRow("NumeroFactura").ToString = TxtFactura.Text Then
                        Exit For
                    End If
                    i = i + 1
                Next
            Else
                ' Edit mode: the delete of the old lines is prepared using the key still held in
                ' dtDatos.Rows(0), and runs once every field has been read, just before the header
                ' is saved. That key is read before the assignments below overwrite it, so
                ' lines stored under the previous key are removed even when the user changed the
                ' key. In edit mode i stays 0, so Rows(0) is also the row being updated.
                Cmd = New SqlClient.SqlCommand("Delete from PoolComprasFacturasLineas where empresa=@empresa and Proveedor=@proveedor and Serie=@serie and NumeroFactura=@NumeroFactura", db)
                Cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                Cmd.Parameters.Add("@Proveedor", SqlDbType.Int).Value = dtDatos.Rows(0)("Proveedor").ToString
                Cmd.Parameters.Add("@Serie", SqlDbType.NVarChar).Value = dtDatos.Rows(0)("Serie").ToString
                Cmd.Parameters.Add("@NumeroFactura", SqlDbType.NVarChar).Value = dtDatos.Rows(0)("NumeroFactura").ToString
            End If
            ' The key columns are written again in both modes, so an edit that changes the
            ' supplier, series or number updates the existing row in place.
            dtDatos.Rows(i).Item("Proveedor") = TxtCodProv.Text
            dtDatos.Rows(i).Item("Serie") = TxtSerie.Text
            dtDatos.Rows(i).Item("NumeroFactura") = TxtFactura.Text
            ' The ComboTipo index maps to the CompraLiquidacion code: 0 gives "C", 1 gives "L", 2
            ' gives "F", and any other index or blank text gives "". The type change handler
            ' compares this stored code with the first letter of the combo text.
            If ComboTipo.Text.Trim <> "" Then
                If ComboTipo.SelectedIndex = 0 Then
                    dtDatos.Rows(i).Item("CompraLiquidacion") = "C"
                ElseIf ComboTipo.SelectedIndex = 1 Then
                    dtDatos.Rows(i).Item("CompraLiquidacion") = "L"
                ElseIf ComboTipo.SelectedIndex = 2 Then
                    dtDatos.Rows(i).Item("CompraLiquidacion") = "F"
                Else
                    dtDatos.Rows(i).Item("CompraLiquidacion") = ""
                End If
            Else
                dtDatos.Rows(i).Item("CompraLiquidacion") = ""
            End If


            ' Each pair of radio buttons maps to a single-letter code. When the first option is
            ' unchecked the other code is stored, so these columns are never left empty.
            If rbCargo.Checked Then
                dtDatos.Rows(i).Item("CargoAbono") = "C"
            Else
                dtDatos.Rows(i).Item("CargoAbono") = "V"
            End If
            If rbElectrica.Checked Then
                dtDatos.Rows(i).Item("TipoEnergia") = "E"
            Else
                dtDatos.Rows(i).Item("TipoEnergia") = "F"
            End If
            ' CDate parses with the current culture. Invalid text throws to the catch before
            ' anything is written. In edit mode the line delete has been prepared by then, but it
            ' has not run yet.
            If TxtFechaFac.Text <> "" Then
                dtDatos.Rows(i).Item("FechaFactura") = CDate(TxtFechaFac.Text)
            Else
                dtDatos.Rows(i).Item("FechaFactura") = DBNull.Value
            End If
            If TxtDesde.Text <> "" Then
                dtDatos.Rows(i).Item("DesdeFecha") = CDate(TxtDesde.Text)
            Else
                dtDatos.Rows(i).Item("DesdeFecha") = DBNull.Value
            End If
            If TxtHasta.Text <> "" Then
                dtDatos.Rows(i).Item("HastaFecha") = CDate(TxtHasta.Text)
            Else
                dtDatos.Rows(i).Item("HastaFecha") = DBNull.Value
            End If
            ' The period year and month are stored as raw text, or as null when blank.
            If TxtPerAño.Text <> "" Then
                dtDatos.Rows(i).Item("PeriodoAño") = TxtPerAño.Text
            Else
                dtDatos.Rows(i).Item("PeriodoAño") = DBNull.Value
            End If
            If TxtPerMes.Text <> "" Then
                dtDatos.Rows(i).Item("PeriodoMes") = TxtPerMes.Text
            Else

                dtDatos.Rows(i).Item("Periodomes") = DBNull.Value
            End If

            If ComboTipoFac.Text.Trim <> "" Then
                ' Only the first character of the trimmed combo text is stored as TipoFactura.
                dtDatos.Rows(i).Item("TipoFactura") = ComboTipoFac.Text.ToString.Trim.Substring(0, 1)
            Else
                dtDatos.Rows(i).Item("TipoFactura") = ""
            End If

            ' dSumaImportes adds up only the three rounded bases, not the VAT amounts or totals.
            ' For example, bases 100.004 and 50 with the third blank give 150.
            Dim dSumaImportes As Double
            dSumaImportes = 0
            If txtBase1.Text <> "" Then
                ' Each amount is rounded to two decimals and parsed with the current culture's
                ' decimal separator. A blank field stores 0, not null.
                dtDatos.Rows(i).Item("Base1") = Math.Round(Double.Parse(txtBase1.Text), 2)
                dSumaImportes = dSumaImportes + Math.Round(Double.Parse(txtBase1.Text), 2)
            Else
                dtDatos.Rows(i).Item("Base1") = 0
            End If
            If txtIVA1.Text <> "" Then
                dtDatos.Rows(i).Item("PorcentajeIVA1") = Math.Round(Double.Parse(txtIVA1.Text), 2)
            Else
                dtDatos.Rows(i).Item("PorcentajeIVA1") = 0
            End If
            If txtImporteIVA1.Text <> "" Then
                dtDatos.Rows(i).Item("ImporteIva1") = Math.Round(Double.Parse(txtImporteIVA1.Text), 2)
            Else
                dtDatos.Rows(i).Item("ImporteIva1") = 0
            End If
            If txtImporte1.Text <> "" Then
                dtDatos.Rows(i).Item("Importe1") = Math.Round(Double.Parse(txtImporte1.Text), 2)
            Else
                dtDatos.Rows(i).Item("Importe1") = 0
            End If

            If txtBase2.Text <> "" Then
                dtDatos.Rows(i).Item("Base2") = Math.Round(Double.Parse(txtBase2.Text), 2)
                dSumaImportes = dSumaImportes + Math.Round(Double.Parse(txtBase2.Text), 2)
            Else
                dtDatos.Rows(i).Item("Base2") = 0
            End If
            If txtIVA2.Text <> "" Then
                dtDatos.Rows(i).Item("PorcentajeIVA2") = Math.Round(Double.Parse(txtIVA2.Text), 2)
            Else
                dtDatos.Rows(i).Item("PorcentajeIVA2") = 0
            End If
            If txtImporteIVA2.Text <> "" Then
                dtDatos.Rows(i).Item("ImporteIva2") = Math.Round(Double.Parse(txtImporteIVA2.Text), 2)
            Else
                dtDatos.Rows(i).Item("ImporteIva2") = 0
            End If
            If txtImporte2.Text <> "" Then
                dtDatos.Rows(i).Item("Importe2") = Math.Round(Double.Parse(txtImporte2.Text), 2)
            Else
                dtDatos.Rows(i).Item("Importe2") = 0
            End If

            If txtBase3.Text <> "" Then
                dtDatos.Rows(i).Item("Base3") = Math.Round(Double.Parse(txtBase3.Text), 2)
                dSumaImportes = dSumaImportes + Math.Round(Double.Parse(txtBase3.Text), 2)
            Else
                dtDatos.Rows(i).Item("Base3") = 0
            End If
            If txtIVA3.Text <> "" Then
                dtDatos.Rows(i).Item("PorcentajeIVA3") = Math.Round(Double.Parse(txtIVA3.Text), 2)
            Else
                dtDatos.Rows(i).Item("PorcentajeIVA3") = 0
            End If
            If txtImporteIVA3.Text <> "" Then
                dtDatos.Rows(i).Item("ImporteIva3") = Math.Round(Double.Parse(txtImporteIVA3.Text), 2)
            Else
                dtDatos.Rows(i).Item("ImporteIva3") = 0
            End If
            If txtImporte3.Text <> "" Then
                dtDatos.Rows(i).Item("Importe3") = Math.Round(Double.Parse(txtImporte3.Text), 2)
            Else
                dtDatos.Rows(i).Item("Importe3") = 0
            End If
            ' ISP flags are stored as "S" or "N", while IE flags are stored as 1 or 0.
            If chkISP1.Checked Then
                dtDatos.Rows(i).Item("ISP1") = "S"
            Else
                dtDatos.Rows(i).Item("ISP1") = "N"
            End If
            If chkISP2.Checked Then
                dtDatos.Rows(i).Item("ISP2") = "S"
            Else
                dtDatos.Rows(i).Item("ISP2") = "N"
            End If
            If chkISP3.Checked Then
                dtDatos.Rows(i).Item("ISP3") = "S"
            Else
                dtDatos.Rows(i).Item("ISP3") = "N"
            End If
            If chkIE1.Checked Then
                dtDatos.Rows(i).Item("IE1") = 1
            Else
                dtDatos.Rows(i).Item("IE1") = 0
            End If
            If chkIE2.Checked Then
                dtDatos.Rows(i).Item("IE2") = 1
            Else
                dtDatos.Rows(i).Item("IE2") = 0
            End If
            If chkIE3.Checked Then
                dtDatos.Rows(i).Item("IE3") = 1
            Else
                dtDatos.Rows(i).Item("IE3") = 0
            End If
            dtDatos.Rows(i).Item("Liquidador") = txtLiquidador.Text
            If txtBaseIE.Text <> "" Then
                dtDatos.Rows(i).Item("BaseIE") = Math.Round(Double.Parse(txtBaseIE.Text), 2)
            Else
                dtDatos.Rows(i).Item("BaseIE") = 0
            End If
            If txtPorcentajeIE.Text <> "" Then
                dtDatos.Rows(i).Item("PorcentajeIE") = Math.Round(Double.Parse(txtPorcentajeIE.Text), 2)
            Else
                dtDatos.Rows(i).Item("PorcentajeIE") = 0
            End If
            If txtCuotaIE.Text <> "" Then
                dtDatos.Rows(i).Item("CuotaIE") = Math.Round(Double.Parse(txtCuotaIE.Text), 2)
            Else
                dtDatos.Rows(i).Item("CuotaIE") = 0
            End If
            If txtTotalFactura.Text <> "" Then
                dtDatos.Rows(i).Item("TotalFactura") = Math.Round(Double.Parse(txtTotalFactura.Text), 2)
            Else
                dtDatos.Rows(i).Item("TotalFactura") = 0
            End If
            If txtEC.Text <> "" Then
                ' Energy quantities are rounded to one decimal, unlike the money fields, which use
                ' two.
                dtDatos.Rows(i).Item("EnergiaComprada") = Math.Round(Double.Parse(txtEC.Text), 1)
            Else
                dtDatos.Rows(i).Item("EnergiaComprada") = 0
            End If
            If txtEV.Text <> "" Then
                dtDatos.Rows(i).Item("EnergiaVendida") = Math.Round(Double.Parse(txtEV.Text), 1)
            Else
                dtDatos.Rows(i).Item("EnergiaVendida") = 0
            End If
            dtDatos.Rows(i).Item("Proceso") = TxtProceso.Text

            ' A blank payment method stores null, while a blank receipt number stores 0.
            If TxtCodPago.Text <> "" Then
                dtDatos.Rows(i).Item("FormaPago") = Integer.Parse(TxtCodPago.Text)
            Else
                dtDatos.Rows(i).Item("FormaPago") = DBNull.Value
            End If

            If TxtRecibo.Text <> "" Then
                dtDatos.Rows(i).Item("NumeroRecibo") = Integer.Parse(TxtRecibo.Text)
            Else
                dtDatos.Rows(i).Item("NumeroRecibo") = 0
            End If

            ' A zero sum is stored as null, as on a new invoice, so no earlier sum is kept.
            If dSumaImportes <> 0 Then
                dtDatos.Rows(i).Item("SumaImportes") = dSumaImportes
            Else
                dtDatos.Rows(i).Item("SumaImportes") = DBNull.Value
            End If
            If TxtVto.Text <> "" Then
                dtDatos.Rows(i).Item("Vencimiento") = CDate(TxtVto.Text)
            Else
                dtDatos.Rows(i).Item("Vencimiento") = DBNull.Value
            End If

            ' The IBAN country and check digits are stored apart from the account, which is the
            ' four account boxes joined without separators.
            dtDatos.Rows(i).Item("PaisIBAN") = txtPaisIBAN.Text
            dtDatos.Rows(i).Item("DcIBAN") = txtDcIBAN.Text

            dtDatos.Rows(i).Item("Domiciliacion") = TxtCuenta1.Text & TxtCuenta2.Text & TxtCuenta3.Text & TxtCuenta4.Text

            If Not Alta Then
                Cmd.ExecuteNonQuery()
            End If
            ' The update writes the added or changed row. In edit mode the old lines have already
            ' been deleted at this point, so a failure here leaves the header without its lines.
            daDatos.Update(dtDatos)

            ' CargarNavegacion reloads dtMover, and the loop finds the saved invoice's position in
            ' it. The line inserts below take their key from dtMover.Rows(iMover), so they need a
            ' matching row. With no match, iMover ends at Rows.Count and those reads throw.
            CargarNavegacion()
            iMover = 0
            For Each dRow In dtMover.Rows
                If dRow("proveedor").ToString = TxtCodProv.Text And dRow("Serie").ToString = TxtSerie.Text And dRow("Proveedor").ToString = TxtCodProv.Text And dRow("NumeroFactura").ToString = TxtFactura.Text Then
                    Exit For
                End If
                iMover = iMover + 1
            Next


            Dim iLinea As Long

            ' Lines are written only when dtConceptos has rows. The grid's UpdateData is called
            ' first, before dtConceptos is read.
            If dtConceptos.Rows.Count > 0 Then
                GridConceptos.UpdateData()

                For Each dRow In dtConceptos.Rows
                    iLinea = iLinea + 1
                    Cmd = New SqlClient.SqlCommand("Insert into PoolComprasFacturasLineas (Empresa,Proveedor,Serie,NumeroFactura,Linea,Concepto,EnergiaMwh,Precio,Importe,CodigoContable) values(@empresa,@Proveedor,@Serie,@NumeroFactura,@Linea,@Concepto,@Energia,@Precio,@Importe,@CodigoContable)", db)
                    Cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = Integer.Parse(CodigoEmpresa.Trim)
                    Cmd.Parameters.Add("@Proveedor", SqlDbType.Int).Value = dtMover.Rows(iMover)("Proveedor")
                    Cmd.Parameters.Add("@Serie", SqlDbType.NVarChar).Value = dtMover.Rows(iMover)("Serie")
                    Cmd.Parameters.Add("@NumeroFactura", SqlDbType.NVarChar).Value = dtMover.Rows(iMover)("NumeroFactura")
                    Cmd.Parameters.Add("@Linea", SqlDbType.Int).Value = iLinea
                    Cmd.Parameters.Add("@Concepto", SqlDbType.NVarChar).Value = dRow("Codigo")
                    ' Null energy, price or amount becomes 0. Any other value is parsed from its
                    ' text and rounded to two decimals. A null CodigoContable stays null.
                    If Not dRow("Energia") Is DBNull.Value Then
                        Cmd.Parameters.Add("@Energia", SqlDbType.Float).Value = Math.Round(Double.Parse(dRow("Energia").ToString), 2)
                    Else
                        Cmd.Parameters.Add("@Energia", SqlDbType.Float).Value = 0
                    End If
                    If Not dRow("Precio") Is DBNull.Value Then
                        Cmd.Parameters.Add("@Precio", SqlDbType.Float).Value = Math.Round(Double.Parse(dRow("Precio").ToString), 2)
                    Else
                        Cmd.Parameters.Add("@Precio", SqlDbType.Float).Value = 0
                    End If
                    If Not dRow("Importe") Is DBNull.Value Then
                        Cmd.Parameters.Add("@Importe", SqlDbType.Float).Value = Math.Round(Double.Parse(dRow("Importe").ToString()), 2)
                    Else
                        Cmd.Parameters.Add("@Importe", SqlDbType.Float).Value = 0
                    End If
                    If Not dRow("CodigoContable") Is DBNull.Value Then
                        Cmd.Parameters.Add("@CodigoContable", SqlDbType.NVarChar).Value = dRow("CodigoContable")
                    Else
                        Cmd.Parameters.Add("@CodigoContable", SqlDbType.NVarChar).Value = DBNull.Value
                    End If

                    Cmd.ExecuteNonQuery()
                Next

            End If
            ' After a new invoice, the supplier, series and payment are saved, the form is
            ' cleared, and the concept template is reloaded for the current type. The saved values
            ' are then put back, so the next invoice for the same supplier needs only its number
            ' and amounts.
            If Alta = True Then
                Dim sSerie As String
                Dim sProveedor As String
                Dim sNomProv As String
                Dim sPago As String
                Dim sNomPago As String

                sSerie = TxtSerie.Text
                sProveedor = TxtCodProv.Text
                sNomProv = TxtNomProv.Text
                sPago = TxtCodPago.Text
                sNomPago = TxtNomPago.Text

                Alta = True
                Desbloquear()
                ' The type handler is called directly only at index 0. The template is loaded
                ' again just below in every case, after Inicializar.
                If ComboTipo.SelectedIndex = 0 Then
                    ComboTipo_SelectedIndexChanged(ComboTipo, Nothing)

                End If
                Inicializar()
                Cmd = New SqlClient.SqlCommand("Delete from " & TablaConceptos & "", db)
                Cmd.ExecuteNonQuery()
                Cmd = New SqlClient.SqlCommand("insert into " & TablaConceptos & " (Codigo,Concepto,Energia,Precio,Importe,Orden,CodigoContable) Select Concepto,Descripcion,0,0,0,Orden, CodigoContable from PoolCompraEnergiaConceptos where empresa=@empresa and TipoFactura=@TipoFactura", db)
                Cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                ' Substring(0, 1) throws on empty combo text. The catch then reports it, after the
                ' header and lines have already been saved.
                Cmd.Parameters.Add("@TipoFactura", SqlDbType.NVarChar).Value = ComboTipo.Text.ToUpper.Trim.Substring(0, 1)
                Cmd.ExecuteNonQuery()
                MostrarConceptos()
                TxtCodProv.Focus()
                TxtSerie.Text = sSerie
                TxtCodProv.Text = sProveedor
                TxtNomProv.Text = sNomProv
                TxtCodPago.Text = sPago
                TxtNomPago.Text = sNomPago
            Else
                ' After an edit, the navigation is reloaded, the current record is shown again and
                ' the fields are locked.
                CargarNavegacion()
                Mostrardatos()

                Bloquear()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
    ''' <summary>
    ''' Drops the staging table if sysobjects lists it as a user table, then recreates it empty.
    ''' TablaConceptos is concatenated straight into the SQL, so it must be a valid table name.
    ''' Codigo holds up to 10 characters, Concepto up to 100 and CodigoContable up to 12.
    ''' </summary>
    Private Sub CrearTemporalConceptos()
        Try
            Cmd = New SqlClient.SqlCommand("if exists (select * from dbo.sysobjects where id = object_id(N'[dbo].[" & TablaConceptos & "]') and OBJECTPROPERTY(id, N'IsUserTable') = 1) drop table [dbo].[" & TablaConceptos & "]", db)
            Cmd.ExecuteNonQuery()
            Cmd = New SqlClient.SqlCommand("Create table " & TablaConceptos & " (Codigo NVARCHAR(10),Concepto nvarchar(100),Energia float,Precio float,Importe float,Orden int, CodigoContable nvarchar(12))", db)
            Cmd.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
    ''' <summary>
    ''' Acts only while the Primero control is disabled. In edit mode it reloads only when the first
    ''' letter of the combo text differs from the stored CompraLiquidacion, so stored "C" with text
    ''' starting with "C" does nothing.
    ''' </summary>
    Private Sub ComboTipo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboTipo.SelectedIndexChanged
        Try
            If Primero.Enabled = False Then
                Dim bVerificar As Boolean
                If Alta = True Then
                    bVerificar = True
                Else
                    If dtDatos.Rows(0)("CompraLiquidacion").ToString <> ComboTipo.Text.Trim.Substring(0, 1) Then
                        bVerificar = True
                    Else
                        bVerificar = False
                    End If
                End If
                If bVerificar = True Then
                    If Alta = False Then
                        ' Confirmation is asked only when editing with concepts already present.
                        ' Answering No leaves both the staging table and the grid unchanged.
                        If dtConceptos.Rows.Count > 0 Then
                            If MessageBox.Show("Se van a asociar los Conceptos de Facturas compra Energía automáticamente, borrando los existentes", "Welnerio", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                                Exit Sub
                            End If
                        End If
                    End If
                    ' All staged concepts are replaced by the template rows for this company and
                    ' type, with energy, price and amount set to zero and Orden copied for
                    ' sorting.
                    Cmd = New SqlClient.SqlCommand("Delete from " & TablaConceptos & "", db)
                    Cmd.ExecuteNonQuery()

                    Cmd = New SqlClient.SqlCommand("insert into " & TablaConceptos & " (Codigo,Concepto,Energia,Precio,Importe,Orden,CodigoContable) Select Concepto,Descripcion,0,0,0,Orden, CodigoContable from PoolCompraEnergiaConceptos where empresa=@empresa and TipoFactura=@TipoFactura", db)
                    Cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                    Cmd.Parameters.Add("@TipoFactura", SqlDbType.NVarChar).Value = ComboTipo.Text.ToUpper.Trim.Substring(0, 1)
                    Cmd.ExecuteNonQuery()
                    MostrarConceptos()

                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub MostrarConceptos()
        Try
            ' Each call builds a new adapter and DataTable and rebinds the grid. Code holding the
            ' previous dtConceptos will not see the new rows.
            cmdConceptos = New SqlClient.SqlCommand("Select * from " & TablaConceptos & " order by Orden", db)
            daConceptos = New SqlClient.SqlDataAdapter(cmdConceptos)
            dtConceptos = New DataTable
            daConceptos.Fill(dtConceptos)
            GridConceptos.SetDataBinding(dtConceptos, "", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
    Private Sub InicializarConceptos()
        Try
            ' Clear empties only the in-memory dtConceptos. The staging table keeps its rows until
            ' the next delete.
            dtConceptos.Clear()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub GridConceptos_KeyDown(sender As Object, e As KeyEventArgs) Handles GridConceptos.KeyDown
    End Sub
End Class
