' Loads one pool purchase invoice header into the form's controls and rebuilds the concept work
' table for it. The key is the company code plus the provider, series and invoice number taken
' from the current row of dtMover. The header query's adapter gets update and insert commands from
' a SqlCommandBuilder, and the adapter, command and table stay in fields outside the method for
' later use. Supplier and payment-method names come from separate lookups, and stored code letters
' are mapped to combo indexes, radio buttons and check boxes; zero or null amounts appear as blank
' boxes. After the fields are filled, the table named in TablaConceptos is emptied and refilled by
' two inserts, and then MostrarConceptos is called; when no header row is found, Inicializar runs
' instead.
Partial Public Class FrmFactuCompraPool
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Only row 0 of the header result is ever read. The WHERE clause matches on company, provider,
    ''' series and invoice number together, so any further rows the query returned would simply be
    ''' ignored.
    ''' </summary>
    Private Sub Mostrardatos()
        Try

            ' Every column read further down must appear in this select list, otherwise Item(...)
            ' throws and the catch reports it. The list is also what SqlCommandBuilder uses to
            ' derive its statements, so a column added here becomes writable through daDatos too.
            ' The builder needs a primary key or unique column in the result to generate the
            ' update command.
            cmdDatos = New SqlClient.SqlCommand("Select Empresa," &
                                                    "Proveedor," &
                                                    "Serie," &
                                                    "NumeroFactura," &
                                                    "CompraLiquidacion," &
                                                    "FechaFactura," &
                                                    "DesdeFecha," &
                                                    "HastaFecha," &
                                                    "PeriodoAño," &
                                                    "PeriodoMes," &
                                                    "Proceso," &
                                                    "TipoFactura," &
                                                    "SumaImportes," &
                                                    "FormaPago," &
                                                    "Domiciliacion," &
                                                    "NumeroRecibo," &
                                                    "Vencimiento," &
                                                    "PorcentajeIva," &
                                                    "ImporteIva," &
                                                    "TotalFactura, " &
                                                   "Base1, " &
                                                   "Base2, " &
                                                   "Base3, " &
                                                   "PorcentajeIVA1, " &
                                                   "PorcentajeIVA2, " &
                                                   "PorcentajeIVA3, " &
                                                   "ImporteIVA1, " &
                                                   "ImporteIVA2, " &
                                                   "ImporteIVA3, " &
                                                   "Importe1, " &
                                                   "Importe2, " &
                                                   "Importe3, " &
                                                   "ISP1, " &
                                                   "ISP2, " &
                                                   "ISP3, " &
                                                    "CargoAbono, " &
                                                    "TipoEnergia, " &
                                                    "PaisIBAN, " &
                                                    "DcIBAN, " &
                                                   "IE1, " &
                                                   "IE2, " &
                                                   "IE3, " &
                                                   "EnergiaComprada, " &
                                                   "EnergiaVendida, " &
                                                   "BaseIE, " &
                                                   "PorcentajeIE, " &
                                                   "CuotaIE, " &
                                                    "Liquidador " &
                                                    "from PoolComprasFacturasDatos " &
                                                    "where " &
                                                    "empresa=@Empresa " &
                                                    "and Proveedor=@proveedor " &
                                                    "and serie=@serie " &
                                                    "and NumeroFactura=@NumeroFactura ", db)
            ' The invoice key comes from row iMover of dtMover, so iMover must be a valid row
            ' index before this runs. The company comes from CodigoEmpresa rather than from
            ' dtMover.
            cmdDatos.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmdDatos.Parameters.Add("@proveedor", SqlDbType.Int).Value = dtMover.Rows(iMover).Item("Proveedor")
            cmdDatos.Parameters.Add("@Serie", SqlDbType.NVarChar).Value = dtMover.Rows(iMover).Item("Serie")
            cmdDatos.Parameters.Add("@NumeroFactura", SqlDbType.NVarChar).Value = dtMover.Rows(iMover).Item("NumeroFActura")

            ' Fill opens a closed connection itself and closes it again afterwards, so this query
            ' works whether or not db is already open.
            daDatos = New SqlClient.SqlDataAdapter(cmdDatos)
            dtDatos = New DataTable
            daDatos.Fill(dtDatos)
            ' The builder generates its commands from cmdDatos's select. Assigning them to daDatos
            ' keeps them on the adapter, which lives outside this method together with dtDatos, so
            ' the loaded row can be written back through that adapter.
            cbdatos = New SqlClient.SqlCommandBuilder(daDatos)
            daDatos.UpdateCommand = cbdatos.GetUpdateCommand
            daDatos.InsertCommand = cbdatos.GetInsertCommand

            ' With no matching header the whole display branch is skipped and the form is reset by
            ' Inicializar instead.
            If dtDatos.Rows.Count > 0 Then
                ' The provider code is shown first and then parsed back for the name lookup. A
                ' value that is not an integer makes Integer.Parse throw, the catch reports it,
                ' and every field after this one keeps its previous contents.
                TxtCodProv.Text = dtDatos.Rows(0).Item("Proveedor").ToString
                ' The column names contain hyphens, which is why they are wrapped in brackets.
                CmdAux = New SqlClient.SqlCommand("Select [pro-raz] from TablaProveedores where [pro-emp]=@empresa and [pro-cod]=@cod", db)
                CmdAux.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                CmdAux.Parameters.Add("@cod", SqlDbType.Int).Value = Integer.Parse(TxtCodProv.Text)
                daAux = New SqlClient.SqlDataAdapter(CmdAux)
                dtAux = New DataTable
                daAux.Fill(dtAux)
                ' The name box is blanked both when the supplier row is missing and when its name
                ' is null, but the code box keeps the code in either case.
                If dtAux.Rows.Count > 0 Then
                    If dtAux.Rows(0).Item("pro-raz") IsNot DBNull.Value Then
                        TxtNomProv.Text = dtAux.Rows(0).Item("pro-raz").ToString
                    Else
                        TxtNomProv.Text = ""
                    End If
                Else
                    TxtNomProv.Text = ""
                End If
                ' The lookup objects are cleared so the same fields can be reused for the
                ' payment-method lookup below.
                CmdAux = Nothing
                daAux = Nothing
                dtAux = Nothing

                TxtSerie.Text = dtDatos.Rows(0).Item("Serie").ToString
                TxtFactura.Text = dtDatos.Rows(0).Item("NumeroFactura").ToString
                ' CompraLiquidacion maps "C" to index 0, "L" to 1 and "F" to 2, while any other
                ' value or null leaves the combo text empty. The resulting ComboTipo.Text is read
                ' again later to choose the invoice-type letter for the concept insert, so this
                ' mapping must run first.
                If dtDatos.Rows(0).Item("CompraLiquidacion") IsNot DBNull.Value Then
                    If dtDatos.Rows(0).Item("CompraLiquidacion").ToString = "C" Then
                        ComboTipo.SelectedIndex = 0
                    ElseIf dtDatos.Rows(0).Item("CompraLiquidacion").ToString = "L" Then
                        ComboTipo.SelectedIndex = 1
                    ElseIf dtDatos.Rows(0).Item("CompraLiquidacion").ToString = "F" Then
                        ComboTipo.SelectedIndex = 2
                    Else
                        ComboTipo.Text = ""
                    End If
                Else
                    ComboTipo.Text = ""
                End If

                ' Dates are shown as dd/MM/yyyy with the day and month padded to two digits. A
                ' DateTimePicker always holds a date, so when the column is null the text box is
                ' blanked and the picker is set to today. Otherwise the picker's text is set from
                ' the same formatted string, which it parses back.
                If dtDatos.Rows(0).Item("FechaFactura") IsNot DBNull.Value Then
                    TxtFechaFac.Text = Format(CDate(dtDatos.Rows(0).Item("FechaFactura")), "dd/MM/yyyy")
                    DTPFechaFac.Text = TxtFechaFac.Text
                Else
                    TxtFechaFac.Text = ""
                    DTPFechaFac.Text = Format(Now, "dd/MM/yyyy")
                End If
                If dtDatos.Rows(0).Item("DesdeFecha") IsNot DBNull.Value Then
                    TxtDesde.Text = Format(CDate(dtDatos.Rows(0).Item("DesdeFecha")), "dd/MM/yyyy")
                    DTPDesde.Text = TxtDesde.Text
                Else
                    TxtDesde.Text = ""
                    DTPDesde.Text = Format(Now, "dd/MM/yyyy")
                End If
                If dtDatos.Rows(0).Item("HastaFecha") IsNot DBNull.Value Then
                    TxtHasta.Text = Format(CDate(dtDatos.Rows(0).Item("HastaFecha")), "dd/MM/yyyy")
                    DTPHasta.Text = TxtHasta.Text
                Else
                    TxtHasta.Text = ""
                    DTPHasta.Text = Format(Now, "dd/MM/yyyy")
                End If
                ' There is no DBNull check here because DBNull.ToString returns an empty string,
                ' so a null liquidador simply shows as blank.
                txtLiquidador.Text = dtDatos.Rows(0).Item("LIQUIDADOR").ToString
                ' The period year and month are shown exactly as stored, without any formatting.
                If dtDatos.Rows(0).Item("PeriodoAño") IsNot DBNull.Value Then
                    TxtPerAño.Text = dtDatos.Rows(0).Item("PeriodoAño").ToString
                Else
                    TxtPerAño.Text = ""
                End If
                If dtDatos.Rows(0).Item("PeriodoMes") IsNot DBNull.Value Then
                    TxtPerMes.Text = dtDatos.Rows(0).Item("PeriodoMes").ToString
                Else
                    TxtPerMes.Text = ""
                End If
                ' TipoFactura maps "O" to index 0, "S" to 1 and "C" to 2. Any other non-null value
                ' falls through to setting the combo text directly.
                If dtDatos.Rows(0).Item("TipoFactura") IsNot DBNull.Value Then
                    If dtDatos.Rows(0).Item("TipoFactura").ToString = "O" Then
                        ComboTipoFac.SelectedIndex = 0
                    ElseIf dtDatos.Rows(0).Item("TipoFactura").ToString = "S" Then
                        ComboTipoFac.SelectedIndex = 1
                    ElseIf dtDatos.Rows(0).Item("TipoFactura").ToString = "C" Then
                        ComboTipoFac.SelectedIndex = 2
                    Else
                        ComboTipoFac.Text = " "
                    End If
                Else
                    ComboTipoFac.Text = ""
                End If

                ' asignamos las bases / IVAs / modalidades e importes de las 3 lineas 
                'si existe dato en el campo importe1 ==> se ha grabado la factura con las nuevas lineas sino las lineas son cero
                txtBase1.Text = ""
                ' Every amount, IVA, energy and IE box starts out blank. Each block below fills
                ' its box only when the stored value is non-null and non-zero, so a stored zero
                ' appears as an empty box rather than as 0.00.
                txtIVA1.Text = ""
                txtImporteIVA1.Text = ""
                txtImporte1.Text = ""
                txtBase2.Text = ""
                txtIVA2.Text = ""
                txtImporteIVA2.Text = ""
                txtImporte2.Text = ""
                txtBase3.Text = ""
                txtIVA3.Text = ""
                txtImporteIVA3.Text = ""
                txtImporte3.Text = ""
                txtTotalFactura.Text = ""
                txtEC.Text = ""
                txtEV.Text = ""
                txtBaseIE.Text = ""
                txtPorcentajeIE.Text = ""
                txtCuotaIE.Text = ""
                ' Each numeric block follows the same steps: a null check, then Double.Parse of
                ' the text form to test for zero, then CDbl for formatting. The "###,##0.00"
                ' pattern groups thousands and always prints two decimals, so 1234.5 becomes
                ' 1,234.50, with separators following the current culture. Both the parse and the
                ' format use that culture, so the text round-trips consistently.
                If dtDatos.Rows(0).Item("Base1") IsNot DBNull.Value Then
                    If Double.Parse(dtDatos.Rows(0).Item("Base1").ToString) <> 0 Then
                        txtBase1.Text = Format(CDbl(dtDatos.Rows(0).Item("Base1")), "###,##0.00")
                    Else
                        txtBase1.Text = ""
                    End If
                Else
                    txtBase1.Text = ""
                End If
                If dtDatos.Rows(0).Item("Base2") IsNot DBNull.Value Then
                    If Double.Parse(dtDatos.Rows(0).Item("Base2").ToString) <> 0 Then
                        txtBase2.Text = Format(CDbl(dtDatos.Rows(0).Item("Base2")), "###,##0.00")
                    Else
                        txtBase2.Text = ""
                    End If
                Else
                    txtBase2.Text = ""
                End If
                If dtDatos.Rows(0).Item("Base3") IsNot DBNull.Value Then
                    If Double.Parse(dtDatos.Rows(0).Item("Base3").ToString) <> 0 Then
                        txtBase3.Text = Format(CDbl(dtDatos.Rows(0).Item("Base3")), "###,##0.00")
                    Else
                        txtBase3.Text = ""
                    End If
                Else
                    txtBase3.Text = ""
                End If
                ' DataTable column lookup falls back to a case-insensitive match, which is why
                ' "PorcentajeIva1", "Porcentajeiva1" and the select list's "PorcentajeIVA1" all
                ' reach the same column.
                If dtDatos.Rows(0).Item("PorcentajeIva1") IsNot DBNull.Value Then
                    If Double.Parse(dtDatos.Rows(0).Item("PorcentajeIva1").ToString) <> 0 Then
                        txtIVA1.Text = Format(CDbl(dtDatos.Rows(0).Item("Porcentajeiva1")), "###,##0.00")
                    Else
                        txtIVA1.Text = ""
                    End If
                Else
                    txtIVA1.Text = ""
                End If
                If dtDatos.Rows(0).Item("PorcentajeIva2") IsNot DBNull.Value Then
                    If Double.Parse(dtDatos.Rows(0).Item("PorcentajeIva2").ToString) <> 0 Then
                        txtIVA2.Text = Format(CDbl(dtDatos.Rows(0).Item("Porcentajeiva2")), "###,##0.00")
                    Else
                        txtIVA2.Text = ""
                    End If
                Else
                    txtIVA2.Text = ""
                End If
                If dtDatos.Rows(0).Item("PorcentajeIva3") IsNot DBNull.Value Then
                    If Double.Parse(dtDatos.Rows(0).Item("PorcentajeIva3").ToString) <> 0 Then
                        txtIVA3.Text = Format(CDbl(dtDatos.Rows(0).Item("Porcentajeiva3")), "###,##0.00")
                    Else
                        txtIVA3.Text = ""
                    End If
                Else
                    txtIVA3.Text = ""
                End If
                ' These are the IVA amounts for the three lines, formatted the same way as the
                ' bases and percentages.
                If dtDatos.Rows(0).Item("ImporteIva1") IsNot DBNull.Value Then
                    If Double.Parse(dtDatos.Rows(0).Item("ImporteIva1").ToString) <> 0 Then
                        txtImporteIVA1.Text = Format(CDbl(dtDatos.Rows(0).Item("ImporteIva1")), "###,##0.00")
                    Else
                        txtImporteIVA1.Text = ""
                    End If
                Else
                    txtImporteIVA1.Text = ""
                End If
                If dtDatos.Rows(0).Item("ImporteIva2") IsNot DBNull.Value Then
                    If Double.Parse(dtDatos.Rows(0).Item("ImporteIva2").ToString) <> 0 Then
                        txtImporteIVA2.Text = Format(CDbl(dtDatos.Rows(0).Item("ImporteIva2")), "###,##0.00")
                    Else
                        txtImporteIVA2.Text = ""
                    End If
                Else
                    txtImporteIVA2.Text = ""
                End If
                If dtDatos.Rows(0).Item("ImporteIva3") IsNot DBNull.Value Then
                    If Double.Parse(dtDatos.Rows(0).Item("ImporteIva3").ToString) <> 0 Then
                        txtImporteIVA3.Text = Format(CDbl(dtDatos.Rows(0).Item("ImporteIva3")), "###,##0.00")
                    Else
                        txtImporteIVA3.Text = ""
                    End If
                Else
                    txtImporteIVA3.Text = ""
                End If
                ' These are the per-line amounts, shown with the same two-decimal format and the
                ' same blank-on-zero rule.
                If dtDatos.Rows(0).Item("Importe1") IsNot DBNull.Value Then
                    If Double.Parse(dtDatos.Rows(0).Item("Importe1").ToString) <> 0 Then
                        txtImporte1.Text = Format(CDbl(dtDatos.Rows(0).Item("Importe1")), "###,##0.00")
                    Else
                        txtImporte1.Text = ""
                    End If
                Else
                    txtImporte1.Text = ""
                End If
                If dtDatos.Rows(0).Item("Importe2") IsNot DBNull.Value Then
                    If Double.Parse(dtDatos.Rows(0).Item("Importe2").ToString) <> 0 Then
                        txtImporte2.Text = Format(CDbl(dtDatos.Rows(0).Item("Importe2")), "###,##0.00")
                    Else
                        txtImporte2.Text = ""
                    End If
                Else
                    txtImporte2.Text = ""
                End If
                If dtDatos.Rows(0).Item("Importe3") IsNot DBNull.Value Then
                    If Double.Parse(dtDatos.Rows(0).Item("Importe3").ToString) <> 0 Then
                        txtImporte3.Text = Format(CDbl(dtDatos.Rows(0).Item("Importe3")), "###,##0.00")
                    Else
                        txtImporte3.Text = ""
                    End If
                Else
                    txtImporte3.Text = ""
                End If

                ' The ISP flags are stored as text: only "S" checks the box, and any other value
                ' or null leaves it unchecked.
                If dtDatos.Rows(0).Item("ISP1") IsNot DBNull.Value Then
                    If dtDatos.Rows(0).Item("ISP1").ToString = "S" Then
                        chkISP1.Checked = True
                    Else
                        chkISP1.Checked = False
                    End If
                Else
                    chkISP1.Checked = False
                End If
                If dtDatos.Rows(0).Item("ISP2") IsNot DBNull.Value Then
                    If dtDatos.Rows(0).Item("ISP2").ToString = "S" Then
                        chkISP2.Checked = True
                    Else
                        chkISP2.Checked = False
                    End If
                Else
                    chkISP2.Checked = False
                End If
                If dtDatos.Rows(0).Item("ISP3") IsNot DBNull.Value Then
                    If dtDatos.Rows(0).Item("ISP3").ToString = "S" Then
                        chkISP3.Checked = True
                    Else
                        chkISP3.Checked = False
                    End If
                Else
                    chkISP3.Checked = False
                End If
                'marcamos si aplica IE
                If dtDatos.Rows(0).Item("IE1") IsNot DBNull.Value Then
                    ' The IE flags are numeric. The text form is converted with CDbl and compared
                    ' to 1, so "1" checks the box while "0" or "2" leave it unchecked. A
                    ' non-numeric text would throw a conversion exception instead.
                    If CDbl(dtDatos.Rows(0).Item("IE1").ToString) = 1 Then
                        chkIE1.Checked = True
                    Else
                        chkIE1.Checked = False
                    End If
                Else
                    chkIE1.Checked = False
                End If
                If dtDatos.Rows(0).Item("IE2") IsNot DBNull.Value Then
                    If CDbl(dtDatos.Rows(0).Item("IE2").ToString) = 1 Then
                        chkIE2.Checked = True
                    Else
                        chkIE2.Checked = False
                    End If
                Else
                    chkIE2.Checked = False
                End If
                If dtDatos.Rows(0).Item("IE3") IsNot DBNull.Value Then
                    If CDbl(dtDatos.Rows(0).Item("IE3").ToString) = 1 Then
                        chkIE3.Checked = True
                    Else
                        chkIE3.Checked = False
                    End If
                Else
                    chkIE3.Checked = False
                End If
                ' The invoice total follows the same rule as the line amounts: null or zero shows
                ' as a blank box.
                If dtDatos.Rows(0).Item("TotalFactura") IsNot DBNull.Value Then
                    If Double.Parse(dtDatos.Rows(0).Item("TotalFactura").ToString) <> 0 Then
                        txtTotalFactura.Text = Format(CDbl(dtDatos.Rows(0).Item("TotalFactura")), "###,##0.00")
                    Else
                        txtTotalFactura.Text = ""
                    End If
                Else
                    txtTotalFactura.Text = ""
                End If
                ' The purchased and sold energy use the same two-decimal format as the money
                ' amounts.
                If dtDatos.Rows(0).Item("EnergiaComprada") IsNot DBNull.Value Then
                    If Double.Parse(dtDatos.Rows(0).Item("EnergiaComprada").ToString) <> 0 Then
                        txtEC.Text = Format(CDbl(dtDatos.Rows(0).Item("EnergiaComprada")), "###,##0.00")
                    Else
                        txtEC.Text = ""
                    End If
                Else
                    txtEC.Text = ""
                End If
                If dtDatos.Rows(0).Item("EnergiaVendida") IsNot DBNull.Value Then
                    If Double.Parse(dtDatos.Rows(0).Item("EnergiaVendida").ToString) <> 0 Then
                        txtEV.Text = Format(CDbl(dtDatos.Rows(0).Item("EnergiaVendida")), "###,##0.00")
                    Else
                        txtEV.Text = ""
                    End If
                Else
                    txtEV.Text = ""
                End If
                ' The process value is copied as plain text, with a null shown as blank.
                If dtDatos.Rows(0).Item("Proceso") IsNot DBNull.Value Then
                    TxtProceso.Text = dtDatos.Rows(0).Item("Proceso").ToString
                Else
                    TxtProceso.Text = ""
                End If
                ' The payment code is shown first and then parsed with Integer.Parse for the
                ' description lookup. Unlike the supplier lookup, when tablafpago has no matching
                ' row both the code and the description are cleared.
                If dtDatos.Rows(0).Item("FormaPago") IsNot DBNull.Value Then
                    TxtCodPago.Text = dtDatos.Rows(0).Item("FormaPago").ToString
                    CmdAux = New SqlClient.SqlCommand("Select [fpa-text] from tablafpago where [fpa-emp]=@empresa and [fpa-cod]=@cod", db)
                    CmdAux.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                    CmdAux.Parameters.Add("@cod", SqlDbType.Int).Value = Integer.Parse(TxtCodPago.Text)
                    daAux = New SqlClient.SqlDataAdapter(CmdAux)
                    dtAux = New DataTable
                    daAux.Fill(dtAux)
                    If dtAux.Rows.Count > 0 Then
                        If dtAux.Rows(0).Item("fpa-text") IsNot DBNull.Value Then
                            ' The read uses "Fpa-text" while the test uses "fpa-text"; the
                            ' case-insensitive column lookup resolves both to the same column.
                            TxtNomPago.Text = dtAux.Rows(0).Item("Fpa-text").ToString
                        Else
                            TxtNomPago.Text = ""
                        End If
                    Else
                        TxtCodPago.Text = ""
                        TxtNomPago.Text = ""
                    End If
                    CmdAux = Nothing
                    daAux = Nothing
                    dtAux = Nothing
                Else
                    TxtCodPago.Text = ""
                    TxtNomPago.Text = ""
                End If
                ' A receipt number of zero counts as no receipt. A non-zero number is shown with
                ' its raw ToString, without the amount format.
                If dtDatos.Rows(0).Item("NumeroRecibo") IsNot DBNull.Value Then
                    If CDbl(dtDatos.Rows(0).Item("NumeroRecibo").ToString) <> 0 Then
                        TxtRecibo.Text = dtDatos.Rows(0).Item("NumeroRecibo").ToString
                    Else
                        TxtRecibo.Text = ""
                    End If
                Else
                    TxtRecibo.Text = ""
                End If

                ' CargoAbono selects rbCargo for "C", for an empty string and for null. Any other
                ' non-empty value selects rbAbonos.
                If dtDatos.Rows(0).Item("CargoAbono") IsNot DBNull.Value Then
                    If dtDatos.Rows(0).Item("CargoAbono").ToString <> "" Then
                        If dtDatos.Rows(0).Item("CargoAbono").ToString = "C" Then
                            rbCargo.Checked = True
                        Else
                            rbAbonos.Checked = True
                        End If
                    Else
                        rbCargo.Checked = True
                    End If
                Else
                    rbCargo.Checked = True
                End If
                ' TipoEnergia selects rbElectrica for "E", for an empty string and for null. Any
                ' other non-empty value selects rbFoto.
                If dtDatos.Rows(0).Item("TipoEnergia") IsNot DBNull.Value Then
                    If dtDatos.Rows(0).Item("TipoEnergia").ToString <> "" Then
                        If dtDatos.Rows(0).Item("TipoEnergia").ToString = "E" Then
                            rbElectrica.Checked = True
                        Else
                            rbFoto.Checked = True
                        End If
                    Else
                        rbElectrica.Checked = True
                    End If
                Else
                    rbElectrica.Checked = True
                End If
                ' The due date is handled like the other dates: blank text and today's date in the
                ' picker when the column is null.
                If dtDatos.Rows(0).Item("Vencimiento") IsNot DBNull.Value Then
                    TxtVto.Text = Format(CDate(dtDatos.Rows(0).Item("Vencimiento")), "dd/MM/yyyy")
                    DTPVto.Text = TxtVto.Text
                Else
                    TxtVto.Text = ""
                    DTPVto.Text = Format(Now, "dd/MM/yyy")
                End If
                ' The IBAN country and check digits are stored in their own columns, apart from
                ' the account digits held in Domiciliacion.
                If dtDatos.Rows(0).Item("PaisIBAN") IsNot DBNull.Value Then
                    txtPaisIBAN.Text = dtDatos.Rows(0).Item("PaisIBAN").ToString
                Else
                    txtPaisIBAN.Text = ""
                End If
                If dtDatos.Rows(0).Item("DcIBAN") IsNot DBNull.Value Then
                    txtDcIBAN.Text = dtDatos.Rows(0).Item("DcIBAN").ToString
                Else
                    txtDcIBAN.Text = ""
                End If
                ' A 20-character account is split into slices of 4, 4, 2 and 10 characters at
                ' offsets 0, 4, 8 and 10. A shorter value fills only the boxes whose whole slice
                ' exists; for example, 9 characters fill TxtCuenta1 and TxtCuenta2 only. In that
                ' case the boxes not reached are not cleared in this branch, and characters beyond
                ' the twentieth are ignored.
                If dtDatos.Rows(0).Item("Domiciliacion") IsNot DBNull.Value Then
                    If dtDatos.Rows(0).Item("Domiciliacion").ToString <> "" Then
                        If dtDatos.Rows(0).Item("Domiciliacion").ToString.Length >= 4 Then
                            TxtCuenta1.Text = dtDatos.Rows(0).Item("Domiciliacion").ToString.Substring(0, 4)
                        End If
                        If dtDatos.Rows(0).Item("Domiciliacion").ToString.Length >= 8 Then
                            TxtCuenta2.Text = dtDatos.Rows(0).Item("Domiciliacion").ToString.Substring(4, 4)
                        End If
                        If dtDatos.Rows(0).Item("Domiciliacion").ToString.Length >= 10 Then
                            TxtCuenta3.Text = dtDatos.Rows(0).Item("Domiciliacion").ToString.Substring(8, 2)
                        End If
                        If dtDatos.Rows(0).Item("Domiciliacion").ToString.Length >= 20 Then
                            TxtCuenta4.Text = dtDatos.Rows(0).Item("Domiciliacion").ToString.Substring(10, 10)
                        End If
                    Else
                        TxtCuenta1.Text = ""
                        TxtCuenta2.Text = ""
                        TxtCuenta3.Text = ""
                        TxtCuenta4.Text = ""
                    End If
                Else
                    TxtCuenta1.Text = ""
                    TxtCuenta2.Text = ""
                    TxtCuenta3.Text = ""
                    TxtCuenta4.Text = ""
                End If
                ' The IE base and quota use the two-decimal format, with zero shown as blank.
                If dtDatos.Rows(0).Item("BaseIE") IsNot DBNull.Value Then
                    If Double.Parse(dtDatos.Rows(0).Item("BaseIE").ToString) <> 0 Then
                        txtBaseIE.Text = Format(CDbl(dtDatos.Rows(0).Item("BaseIE")), "###,##0.00")
                    Else
                        txtBaseIE.Text = ""
                    End If
                Else
                    txtBaseIE.Text = ""
                End If
                If dtDatos.Rows(0).Item("PorcentajeIE") IsNot DBNull.Value Then
                    If Double.Parse(dtDatos.Rows(0).Item("PorcentajeIE").ToString) <> 0 Then
                        ' The IE percentage uses six decimals, so 5.113 is shown as 5.113000, with
                        ' separators following the current culture.
                        txtPorcentajeIE.Text = Format(CDbl(dtDatos.Rows(0).Item("PorcentajeIE")), "###,##0.000000")
                    Else
                        txtPorcentajeIE.Text = ""
                    End If
                Else
                    txtPorcentajeIE.Text = ""
                End If
                If dtDatos.Rows(0).Item("CuotaIE") IsNot DBNull.Value Then
                    If Double.Parse(dtDatos.Rows(0).Item("CuotaIE").ToString) <> 0 Then
                        txtCuotaIE.Text = Format(CDbl(dtDatos.Rows(0).Item("CuotaIE")), "###,##0.00")
                    Else
                        txtCuotaIE.Text = ""
                    End If
                Else
                    txtCuotaIE.Text = ""
                End If

                ' This deletes every row in the table named by TablaConceptos before it is
                ' refilled for this invoice. The table name is concatenated into the SQL because a
                ' table name cannot be passed as a parameter. ExecuteNonQuery needs db to be open
                ' already, unlike Fill, which opens the connection itself.
                Cmd = New SqlClient.SqlCommand("Delete from " & TablaConceptos & "", db)
                Cmd.ExecuteNonQuery()

                'primero insertamos los conceptos que tengan datos
                Cmd = New SqlClient.SqlCommand("insert into " & TablaConceptos & " " &
                                    "(Codigo," &
                                    "Concepto," &
                                    "Energia," &
                                    "Precio," &
                                    "Importe," &
                                    "Orden," &
                                    "CodigoContable) " &         'aqui metemos los datos de los conceptos
                                    "Select " &
                                    "PoolComprasFacturasLineas.Concepto, " &
                                    "     PoolCompraEnergiaConceptos.Descripcion, " &
                                    "   PoolComprasFacturasLineas.EnergiaMwh, " &
                                    "     PoolComprasFacturasLineas.Precio, " &
                                    "         PoolComprasFacturasLineas.Importe, " &
                                    "        PoolCompraEnergiaConceptos.Orden, " &
                                    "         PoolComprasFacturasLineas.CodigoContable " &
                                    "  from PoolComprasFacturasLineas " &
                                    "                 INNER join PoolCompraEnergiaConceptos " &
                                    "      on PoolComprasFacturasLineas.empresa=PoolCompraEnergiaConceptos.empresa " &
                                    "    and PoolComprasFacturasLineas.Concepto=PoolCompraEnergiaConceptos.Concepto " &
                                    " where PoolComprasFacturasLineas.empresa=@empresa " &
                                    "               and PoolComprasFacturasLineas.Proveedor=@Proveedor " &
                                    "         and PoolComprasFacturasLineas.Serie=@Serie " &
                                    "                 and PoolComprasFacturasLineas.NumeroFactura=@NumeroFactura " &
                                    "                 AND POOLCOMPRASFACTURASLINEAS.IMPORTE <> 0" &
                                    " Order by PoolComprasFacturasLineas.Linea", db)
                ' The first insert copies this invoice's lines with a non-zero Importe, ordered by
                ' Linea. Each line is joined to its concept for the description and the display
                ' order; a line whose concept has no row for the same company is dropped by the
                ' inner join. The key values are taken from dtDatos row 0, which matched the
                ' dtMover key used for the header query.
                Cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                Cmd.Parameters.Add("@Proveedor", SqlDbType.Int).Value = dtDatos.Rows(0).Item("Proveedor")
                Cmd.Parameters.Add("@Serie", SqlDbType.NVarChar).Value = dtDatos.Rows(0).Item("Serie")
                Cmd.Parameters.Add("@NumeroFactura", SqlDbType.NVarChar).Value = dtDatos.Rows(0).Item("NumeroFactura")
                Cmd.ExecuteNonQuery()
                'luego insertamos los conceptos que aun no tengan datos
                Cmd = New SqlClient.SqlCommand("insert into " & TablaConceptos & " " &
                                        "(Codigo," &
                                        "Concepto," &
                                        "Energia," &
                                        "Precio," &
                                        "Importe," &
                                        "Orden," &
                                        "CodigoContable) " &         'aqui metemos los datos de los conceptos   
                                    "Select " &
                                    "PoolCompraEnergiaConceptos.Concepto," &
                                    "PoolCompraEnergiaConceptos.Descripcion," &
                                    "0," &
                                    "0," &
                                    "0," &
                                    "PoolCompraEnergiaConceptos.Orden," &
                                    "PoolComprasFacturasLineas.CodigoContable " &
                                    "from PoolCompraEnergiaConceptos " &
                                        "INNER join PoolComprasFacturasLineas " &
                                        "on PoolCompraEnergiaConceptos.empresa=PoolComprasFacturasLineas.empresa " &
                                        "and PoolCompraEnergiaConceptos.Concepto=PoolComprasFacturasLineas.Concepto " &
                                    "where PoolCompraEnergiaConceptos.empresa=@empresa " &
                                    "and PoolCompraEnergiaConceptos.TipoFactura=@TipoFactura " &
                                    "and PoolComprasFacturasLineas.empresa is null", db)
                ' The second insert writes 0 for Energia, Precio and Importe, takes the
                ' description and order from PoolCompraEnergiaConceptos, and filters concepts by
                ' company and by the invoice-type letter.
                Cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                ' The letter is the first character of ComboTipo's current text after trimming and
                ' upper-casing, so it depends on the CompraLiquidacion mapping above. When that
                ' text is empty, Substring(0, 1) throws and the catch reports it. By then the work
                ' table has already been emptied and the first insert done.
                Cmd.Parameters.Add("@TipoFactura", SqlDbType.NVarChar).Value = ComboTipo.Text.ToUpper.Trim.Substring(0, 1)
                Cmd.ExecuteNonQuery()
                ' MostrarConceptos runs only after both inserts have finished, so it sees the
                ' refilled work table.
                MostrarConceptos()
            Else
                ' Inicializar runs when no header row matched the key from dtMover.
                Inicializar()
            End If

        Catch ex As Exception
            ' Any failure in the queries, parsing or conversions stops the method at that point.
            ' Controls filled before the failure keep their new values, the rest keep their old
            ' ones, and only the exception message is shown.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class
