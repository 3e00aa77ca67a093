' Runs the form's lookup pop-ups, formats its concept grid and puts the form into edit mode. One
' grid, GridBuscar, serves every lookup: each button handler moves it to a fixed point, reshapes
' its columns, fills the shared dtBuscar table from a query filtered by CodigoEmpresa and shows
' it. Clicking the same button while the grid is open at that point hides it. Choosing a row by
' double-click or Enter reads the grid's Y position to decide which fields get the values, then
' runs that field's Leave handler. Primero.Enabled acts as the mode flag: Desbloquear turns it
' off, which changes the provider query and the focus order.
Imports System.Data.SqlClient

Partial Public Class FrmFactuCompraPool
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the provider lookup at (97, 111); GridBuscar_DoubleClick relies on Y = 111 to copy the
    ''' chosen row into TxtCodProv and TxtNomProv.
    ''' </summary>
    Private Sub BtnNomProv2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNomProv2.Click
        Try

            ' Acts as a toggle: the grid is open and sitting at this button's position, so a
            ' second click closes it instead of running the query again.
            If GridBuscar.Visible And GridBuscar.Location.X = 97 And GridBuscar.Location.Y = 111 Then
                GridBuscar.Visible = False
                Exit Sub
            End If

            ' GridBuscar is shared by every lookup, so captions, width, visibility, format and
            ' alignment of both columns must be set again each time.
            GridBuscar.Columns(0).Caption = "Proveedor"
            GridBuscar.Columns(1).Caption = "Nombre"

            GridBuscar.Width = 486
            GridBuscar.Splits(0).DisplayColumns(1).Visible = True
            ' Clears the dd/MM/yyyy format that BtnRecibo_Click leaves on column 1, so that
            ' provider names show as plain text.
            GridBuscar.Columns(1).NumberFormat = ""
            GridBuscar.Splits(0).DisplayColumns(0).Width = 80
            GridBuscar.Splits(0).DisplayColumns(0).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.General
            GridBuscar.Splits(0).DisplayColumns(1).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center

            GridBuscar.Location = New Point(97, 111)

            ' Primero is enabled only while browsing; Desbloquear disables it for editing. When
            ' browsing, only providers that already have rows in PoolComprasFacturasDatos for this
            ' company are offered. When editing, the whole provider table is offered.
            If Primero.Enabled = True Then
                If Trim(TxtNomProv.Text) = "" Then
                    ' DISTINCT, because a provider has many invoice rows. The left join keeps pool
                    ' rows whose provider code has no match in TablaProveedores, so their name
                    ' comes back null.
                    cmdBuscar = New SqlCommand("Select distinct PoolComprasFacturasDatos.Proveedor,[TablaProveedores].[pro-raz] from PoolComprasFacturasDatos left join TablaProveedores on PoolComprasFacturasDatos.empresa=TablaProveedores.[pro-emp] and PoolComprasFacturasDatos.Proveedor=TablaProveedores.[pro-cod] where PoolComprasFacturasDatos.empresa=@empresa order by TablaProveedores.[pro-raz]", db)
                Else
                    ' Searching by name lists every provider whose name sorts at or after the
                    ' typed text, not only names that contain it. Typing "GAR" starts the list at
                    ' the first name at or beyond "GAR" and continues to the end of the alphabet.
                    cmdBuscar = New SqlCommand("Select distinct PoolComprasFacturasDatos.Proveedor,TablaProveedores.[pro-raz] from PoolComprasFacturasDatos left join TablaProveedores on PoolComprasFacturasDatos.empresa=TablaProveedores.[pro-emp] and PoolComprasFacturasDatos.Proveedor=TablaProveedores.[pro-cod] where PoolComprasFacturasDatos.empresa=@empresa and [pro-raz] >= @Nombre order by TablaProveedores.[pro-raz]", db)
                    cmdBuscar.Parameters.Add("@Nombre", SqlDbType.NVarChar).Value = TxtNomProv.Text.Trim
                End If

                ' The bound field names follow the query columns: Proveedor from the pool table
                ' here, pro-cod from the provider table in the other branch.
                GridBuscar.Columns(0).DataField = "Proveedor"
                GridBuscar.Columns(1).DataField = "pro-raz"
            Else
                GridBuscar.Columns(0).DataField = "pro-cod"
                GridBuscar.Columns(1).DataField = "pro-raz"

                If Trim(TxtNomProv.Text) = "" Then
                    cmdBuscar = New SqlCommand("Select [pro-cod],[pro-raz] from TablaProveedores where [pro-emp]=@empresa order by [pro-raz]", db)
                Else
                    cmdBuscar = New SqlCommand("Select [pro-cod],[pro-raz] from TablaProveedores where [pro-emp]=@empresa and [pro-raz] >= @Nombre order by [pro-raz]", db)
                    cmdBuscar.Parameters.Add("@Nombre", SqlDbType.NVarChar).Value = TxtNomProv.Text.Trim
                End If
            End If
            ' Added after the branches so that all four provider queries get the company filter.
            cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa

            ' A new adapter and table replace the previous lookup's results, so the grid never
            ' shows rows from another lookup.
            daBuscar = New SqlDataAdapter(cmdBuscar)
            dtBuscar = New DataTable
            daBuscar.Fill(dtBuscar)

            ' Binding again makes the grid pick up the DataField names just assigned for this
            ' lookup.
            GridBuscar.SetDataBinding(dtBuscar, "", True)

            ' BringToFront keeps the pop-up above the form's other controls; focus on the grid
            ' lets Enter in GridBuscar_KeyPress choose a row.
            GridBuscar.Visible = True
            GridBuscar.BringToFront()
            GridBuscar.Focus()


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Copies the current grid row into the fields of whichever lookup is open. The lookup is
    ''' identified only by GridBuscar.Location.Y, so the Y values here must match those set by the
    ''' button handlers. The three payment buttons share Y = 170 and end in the same branch.
    ''' </summary>
    Private Sub GridBuscar_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridBuscar.DoubleClick
        Try
            If GridBuscar.Location.Y = 111 Then
                TxtCodProv.Text = GridBuscar.Columns(0).Text
                TxtNomProv.Text = GridBuscar.Columns(1).Text
                ' Run the Leave handler directly, because setting Text from code does not run the
                ' validation and loading that happen when the user leaves the field.
                TxtCodProv_Leave(TxtCodProv, Nothing)
                ' In edit mode the next field is the type combo; in browse mode the next step is
                ' picking a serie, then an invoice number.
                If Primero.Enabled = False Then
                    ComboTipo.Focus()
                    ComboTipo.SelectionStart = 0
                    ComboTipo.SelectionLength = Len(ComboTipo.Text)
                Else
                    TxtSerie.Focus()
                    TxtSerie.SelectionStart = 0
                    TxtSerie.SelectionLength = Len(TxtSerie.Text)
                End If
            ElseIf GridBuscar.Location.Y = 170 Then
                TxtCodPago.Text = GridBuscar.Columns(0).Text
                TxtNomPago.Text = GridBuscar.Columns(1).Text
                TxtCodPago_Leave(TxtCodPago, Nothing)
                TxtCuenta1.Focus()
                TxtCuenta1.SelectionStart = 0
                TxtCuenta1.SelectionLength = Len(TxtCuenta1.Text)
            ElseIf GridBuscar.Location.Y = 194 Then
                TxtSerie.Text = GridBuscar.Columns(0).Text
                TxtSerie_Leave(TxtSerie, Nothing)
                TxtFactura.Focus()
                TxtFactura.SelectionStart = 0
                TxtFactura.SelectionLength = Len(TxtFactura.Text)
            ElseIf GridBuscar.Location.Y = 219 Then
                TxtFactura.Text = GridBuscar.Columns(0).Text
                TxtFactura_Leave(TxtFactura, Nothing)
                TxtFechaFac.Focus()
                TxtFechaFac.SelectionStart = 0
                TxtFechaFac.SelectionLength = Len(TxtFechaFac.Text)
            ElseIf GridBuscar.Location.Y = 218 Then
                TxtRecibo.Text = GridBuscar.Columns(0).Text
                ' Column 1 shows the due date formatted dd/MM/yyyy, and its text is trimmed before
                ' it goes into TxtVto. TxtVto_Leave runs before TxtRecibo_Leave, so the due date
                ' is processed first.
                TxtVto.Text = GridBuscar.Columns(1).Text.Trim
                TxtVto_Leave(TxtVto, Nothing)
                TxtRecibo_Leave(TxtRecibo, Nothing)
            End If

            ' Closes the pop-up after every choice. If an exception is thrown above, the catch
            ' shows the message and the grid stays open.
            GridBuscar.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Lists every payment method for the company ordered by code, with no name filter. It opens at
    ''' X = 468, which sets its toggle apart from the two name searches at Y = 170.
    ''' </summary>
    Private Sub BtnCodPago_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCodPago.Click
        Try
            If GridBuscar.Visible And GridBuscar.Location.X = 468 And GridBuscar.Location.Y = 170 Then
                GridBuscar.Visible = False
                Exit Sub
            End If
            GridBuscar.Location = New Point(468, 170)
            GridBuscar.Width = 486

            GridBuscar.Splits(0).DisplayColumns(1).Visible = True
            GridBuscar.Columns(1).NumberFormat = ""
            GridBuscar.Splits(0).DisplayColumns(0).Width = 80
            GridBuscar.Splits(0).DisplayColumns(0).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.General
            GridBuscar.Splits(0).DisplayColumns(1).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center

            ' The fpa-cod and fpa-text fields must match the columns named in the query below, or
            ' the grid columns bind to nothing.
            GridBuscar.Columns(0).DataField = "fpa-cod"
            GridBuscar.Columns(1).DataField = "fpa-text"

            GridBuscar.Columns(0).Caption = "Código"
            GridBuscar.Columns(1).Caption = "Nombre"

            cmdBuscar = New SqlCommand("Select [fpa-cod],[fpa-text] from tablafpago where [fpa-emp]=@empresa order by [fpa-cod]", db)
            cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            daBuscar = New SqlDataAdapter(cmdBuscar)
            dtBuscar = New DataTable
            daBuscar.Fill(dtBuscar)
            GridBuscar.SetDataBinding(dtBuscar, "", True)

            GridBuscar.Visible = True
            GridBuscar.BringToFront()
            GridBuscar.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Name search for payment methods at X = 470. A non-empty TxtNomPago keeps only methods whose
    ''' text contains it anywhere.
    ''' </summary>
    Private Sub BtnNomPago1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNomPago1.Click
        Try
            If GridBuscar.Visible And GridBuscar.Location.X = 470 And GridBuscar.Location.Y = 170 Then
                GridBuscar.Visible = False
                Exit Sub
            End If
            GridBuscar.Location = New Point(470, 170)
            GridBuscar.Width = 486

            GridBuscar.Splits(0).DisplayColumns(1).Visible = True
            GridBuscar.Columns(1).NumberFormat = ""
            GridBuscar.Splits(0).DisplayColumns(0).Width = 80
            GridBuscar.Splits(0).DisplayColumns(0).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.General
            GridBuscar.Splits(0).DisplayColumns(1).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center

            GridBuscar.Columns(0).DataField = "fpa-cod"
            GridBuscar.Columns(1).DataField = "fpa-text"

            GridBuscar.Columns(0).Caption = "Código"
            GridBuscar.Columns(1).Caption = "Nombre"

            If Trim(TxtNomPago.Text) = "" Then
                cmdBuscar = New SqlCommand("Select [fpa-cod],[fpa-text] from tablafpago where [fpa-emp]=@empresa order by [fpa-text]", db)
            Else
                ' The pattern is built in SQL around the parameter, so the typed text is never
                ' joined into the command string. Wildcard characters the user types, such as % or
                ' _, still act as wildcards.
                cmdBuscar = New SqlCommand("Select [fpa-cod],[fpa-text] from tablafpago where [fpa-emp]=@empresa and [fpa-text] like '%' + @Nombre + '%' order by [fpa-text]", db)
                cmdBuscar.Parameters.Add("@Nombre", SqlDbType.NVarChar).Value = TxtNomPago.Text.Trim
            End If
            cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            daBuscar = New SqlDataAdapter(cmdBuscar)
            dtBuscar = New DataTable
            daBuscar.Fill(dtBuscar)
            GridBuscar.SetDataBinding(dtBuscar, "", True)

            GridBuscar.Visible = True
            GridBuscar.BringToFront()
            GridBuscar.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Second payment-name search at X = 471. Unlike BtnNomPago1_Click, it lists every method from
    ''' the typed text onward in alphabetical order instead of matching a substring.
    ''' </summary>
    Private Sub BtnNomPago2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNomPago2.Click
        Try
            If GridBuscar.Visible And GridBuscar.Location.X = 471 And GridBuscar.Location.Y = 170 Then
                GridBuscar.Visible = False
                Exit Sub
            End If
            GridBuscar.Location = New Point(471, 170)
            GridBuscar.Width = 486

            GridBuscar.Splits(0).DisplayColumns(1).Visible = True
            GridBuscar.Columns(1).NumberFormat = ""
            GridBuscar.Splits(0).DisplayColumns(0).Width = 80
            GridBuscar.Splits(0).DisplayColumns(0).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.General
            GridBuscar.Splits(0).DisplayColumns(1).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center

            GridBuscar.Columns(0).DataField = "fpa-cod"
            GridBuscar.Columns(1).DataField = "fpa-text"

            GridBuscar.Columns(0).Caption = "Código"
            GridBuscar.Columns(1).Caption = "Nombre"

            If Trim(TxtNomPago.Text) = "" Then
                cmdBuscar = New SqlCommand("Select [fpa-cod],[fpa-text] from tablafpago where [fpa-emp]=@empresa order by [fpa-text]", db)
            Else
                cmdBuscar = New SqlCommand("Select [fpa-cod],[fpa-text] from tablafpago where [fpa-emp]=@empresa and [fpa-text] >= @Nombre order by [fpa-text]", db)
                cmdBuscar.Parameters.Add("@Nombre", SqlDbType.NVarChar).Value = TxtNomPago.Text.Trim
            End If
            cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            daBuscar = New SqlDataAdapter(cmdBuscar)
            dtBuscar = New DataTable
            daBuscar.Fill(dtBuscar)
            GridBuscar.SetDataBinding(dtBuscar, "", True)

            GridBuscar.Visible = True
            GridBuscar.BringToFront()
            GridBuscar.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Formats numeric cells of GridConceptos for display only; the bound values are not changed.
    ''' In columns 2, 3 and 4 a value of "0" shows as blank. Column 4 shows 2 decimals, column 2
    ''' shows 4 and column 3 shows 6, with thousands grouping. For example, 1234.5 in column 4 shows
    ''' as 1,234.50 with the current culture's separators.
    ''' </summary>
    Private Sub GridConceptos_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles GridConceptos.FormatText
        Try
            If e.ColIndex = 2 Or e.ColIndex = 4 Then
                If e.Value.ToString = "0" Then
                    e.Value = ""
                Else
                    ' An empty value is left as it is, because CDbl cannot convert an empty
                    ' string.
                    If e.Value.ToString = "" Then
                    Else
                        If e.ColIndex = 4 Then
                            e.Value = Format(CDbl(e.Value), "###,##0.00")
                        Else
                            e.Value = Format(CDbl(e.Value), "###,##0.0000")
                        End If
                    End If
                End If
            ElseIf e.ColIndex = 3 Then
                If e.Value.ToString = "0" Then
                    e.Value = ""
                Else
                    If e.Value.ToString = "" Then
                    Else
                        ' CDbl converts by the current culture, so stored text must use that
                        ' culture's decimal separator. If conversion fails, the catch shows the
                        ' error message.
                        e.Value = Format(CDbl(e.Value), "###,##0.000000")
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Enter in the lookup grid does the same as a double-click. Handled = True stops the key from
    ''' being processed any further.
    ''' </summary>
    Private Sub GridBuscar_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles GridBuscar.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                GridBuscar_DoubleClick(GridBuscar, e)
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Lists the distinct series already recorded in the pool for the selected provider. The toggle
    ''' position is (147, 194).
    ''' </summary>
    Private Sub BtnSerie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSerie.Click
        Try

            If GridBuscar.Visible And GridBuscar.Location.X = 147 And GridBuscar.Location.Y = 194 Then
                GridBuscar.Visible = False
                Exit Sub
            End If

            ' The query filters by provider, so a provider code is required first. Integer.Parse
            ' below still throws on non-numeric text, and the catch reports it.
            If TxtCodProv.Text = "" Then
                MessageBox.Show("Primero debe seleccionar un Proveedor", "Welnerio")
                TxtCodProv.Focus()
                Exit Sub
            End If

            ' A narrow grid, because series and invoice numbers use only column 0; column 1 is
            ' hidden rather than reformatted.
            GridBuscar.Width = 167

            GridBuscar.Splits(0).DisplayColumns(1).Visible = False
            GridBuscar.Splits(0).DisplayColumns(0).Width = 80
            GridBuscar.Splits(0).DisplayColumns(0).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center

            GridBuscar.Location = New Point(147, 194)

            GridBuscar.Columns(0).DataField = "Serie"
            GridBuscar.Columns(0).Caption = "Serie"

            ' The join to TablaProveedores adds no output column or filter here; the results
            ' depend only on company, provider and serie.
            cmdBuscar = New SqlCommand("Select distinct PoolComprasFacturasDatos.Serie from PoolComprasFacturasDatos left join TablaProveedores on PoolComprasFacturasDatos.empresa=TablaProveedores.[pro-emp] and PoolComprasFacturasDatos.Proveedor=TablaProveedores.[pro-cod] where PoolComprasFacturasDatos.empresa=@empresa and PoolComprasFacturasDatos.Proveedor=@Proveedor order by PoolComprasFacturasDatos.Serie", db)

            cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmdBuscar.Parameters.Add("@Proveedor", SqlDbType.Int).Value = Integer.Parse(TxtCodProv.Text)
            daBuscar = New SqlDataAdapter(cmdBuscar)
            dtBuscar = New DataTable
            daBuscar.Fill(dtBuscar)
            GridBuscar.SetDataBinding(dtBuscar, "", True)

            GridBuscar.Visible = True
            GridBuscar.BringToFront()
            GridBuscar.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Lists the invoice numbers recorded for the chosen provider and serie, at (147, 219). Only
    ''' TxtSerie is checked, so an empty or non-numeric TxtCodProv makes Integer.Parse throw, and
    ''' the catch shows the error message.
    ''' </summary>
    Private Sub BtnNumFac_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNumFac.Click
        Try
            If GridBuscar.Visible And GridBuscar.Location.X = 147 And GridBuscar.Location.Y = 219 Then
                GridBuscar.Visible = False
                Exit Sub
            End If

            If TxtSerie.Text = "" Then
                MessageBox.Show("Primero debe seleccionar una Serie", "Welnerio")
                TxtSerie.Focus()
                Exit Sub
            End If

            GridBuscar.Width = 167

            GridBuscar.Splits(0).DisplayColumns(1).Visible = False
            GridBuscar.Splits(0).DisplayColumns(0).Width = 80
            GridBuscar.Splits(0).DisplayColumns(0).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center

            GridBuscar.Location = New Point(147, 219)
            GridBuscar.Columns(0).Caption = "Factura"
            GridBuscar.Columns(0).DataField = "NumeroFactura"

            cmdBuscar = New SqlCommand("Select distinct PoolComprasFacturasDatos.NumeroFactura from PoolComprasFacturasDatos left join TablaProveedores on PoolComprasFacturasDatos.empresa=TablaProveedores.[pro-emp] and PoolComprasFacturasDatos.Proveedor=TablaProveedores.[pro-cod] where PoolComprasFacturasDatos.empresa=@empresa and PoolComprasFacturasDatos.Proveedor=@Proveedor and PoolComprasFacturasDatos.Serie=@Serie order by PoolComprasFacturasDatos.NumeroFactura", db)
            cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmdBuscar.Parameters.Add("@Proveedor", SqlDbType.Int).Value = Integer.Parse(TxtCodProv.Text)
            ' The serie is passed exactly as typed, untrimmed, so surrounding spaces take part in
            ' the match.
            cmdBuscar.Parameters.Add("@Serie", SqlDbType.NVarChar).Value = TxtSerie.Text
            daBuscar = New SqlDataAdapter(cmdBuscar)
            dtBuscar = New DataTable
            daBuscar.Fill(dtBuscar)
            GridBuscar.SetDataBinding(dtBuscar, "", True)

            GridBuscar.Visible = True
            GridBuscar.BringToFront()
            GridBuscar.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Lists receipts and their due dates at (468, 218). It filters by provider only when
    ''' TxtCodProv has text; otherwise it lists every receipt for the company.
    ''' </summary>
    Private Sub BtnRecibo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRecibo.Click
        Try
            If GridBuscar.Visible And GridBuscar.Location.X = 468 And GridBuscar.Location.Y = 218 Then
                GridBuscar.Visible = False
                Exit Sub
            End If

            GridBuscar.Width = 175

            GridBuscar.Splits(0).DisplayColumns(1).Visible = True
            ' The format is cleared first and then set to dd/MM/yyyy below; that date format stays
            ' on column 1 until the next lookup that resets it.
            GridBuscar.Columns(1).NumberFormat = ""
            GridBuscar.Splits(0).DisplayColumns(0).Width = 90
            GridBuscar.Splits(0).DisplayColumns(0).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.General
            GridBuscar.Splits(0).DisplayColumns(1).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.General

            GridBuscar.Location = New Point(468, 218)

            GridBuscar.Columns(0).DataField = "Numero_recibo"
            GridBuscar.Columns(1).DataField = "Fecha_vencimiento"

            GridBuscar.Columns(0).Caption = "Recibo"
            GridBuscar.Columns(1).Caption = "Vto"
            GridBuscar.Columns(1).NumberFormat = "dd/MM/yyyy"

            If TxtCodProv.Text = "" Then
                cmdBuscar = New SqlCommand("Select Numero_recibo,Fecha_vencimiento from ReciboPagos where codigo_empresa=@Empresa order by Numero_Recibo", db)
            Else
                cmdBuscar = New SqlCommand("Select Numero_recibo,Fecha_vencimiento from ReciboPagos where codigo_empresa=@empresa and Codigo_Proveedor=@Proveedor order by Numero_Recibo", db)
            End If

            cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            ' @Proveedor is added only when the provider query above was chosen, so the parameters
            ' always match the SQL text.
            If TxtCodProv.Text <> "" Then
                cmdBuscar.Parameters.Add("@Proveedor", SqlDbType.Int).Value = Integer.Parse(TxtCodProv.Text)
            End If
            daBuscar = New SqlDataAdapter(cmdBuscar)
            dtBuscar = New DataTable
            daBuscar.Fill(dtBuscar)
            GridBuscar.SetDataBinding(dtBuscar, "", True)

            GridBuscar.Visible = True
            GridBuscar.BringToFront()
            GridBuscar.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Starts a new record. Alta = True marks that Guardar is working on a new record, Desbloquear
    ''' opens the fields for input, and Inicializar runs last before focus goes to the provider
    ''' code.
    ''' </summary>
    Private Sub Nuevo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Nuevo.Click
        Try

            Alta = True

            Desbloquear()
            ' Changing the selection runs ComboTipo_SelectedIndexChanged on its own. When the
            ' combo is already at index 0 there is no change, so the handler is called directly to
            ' apply that type's setup anyway.
            If ComboTipo.SelectedIndex = 0 Then
                ComboTipo_SelectedIndexChanged(ComboTipo, Nothing)
            End If
            Inicializar()
            TxtCodProv.Focus()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Switches the form to edit mode. It hides any open lookup, disables navigation and the record
    ''' actions, enables Guardar and Cancelar, and unlocks the data fields.
    ''' </summary>
    Private Sub Desbloquear()
        Try

            If GridBuscar.Visible = True Then
                GridBuscar.Visible = False
            End If
            GridConceptos.Enabled = True

            ' Disabling Primero also tells the provider lookup and GridBuscar_DoubleClick that the
            ' form is in edit mode.
            Primero.Enabled = False
            Anterior.Enabled = False
            Siguiente.Enabled = False
            Ultimo.Enabled = False
            Nuevo.Enabled = False
            Importar.Enabled = False
            Modificar.Enabled = False
            Eliminar.Enabled = False
            Imprimir.Enabled = False
            Salir.Enabled = False
            Guardar.Enabled = True
            Cancelar.Enabled = True

            ComboTipo.Enabled = True

            TxtFechaFac.ReadOnly = False
            DTPFechaFac.Enabled = True
            TxtDesde.ReadOnly = False
            DTPDesde.Enabled = True
            TxtHasta.ReadOnly = False
            DTPHasta.Enabled = True
            TxtPerAño.ReadOnly = False
            TxtPerMes.ReadOnly = False

            ComboTipoFac.Enabled = True

            txtBase1.ReadOnly = False
            txtIVA1.ReadOnly = False
            txtImporteIVA1.ReadOnly = False
            txtImporte1.ReadOnly = False
            chkISP1.Enabled = True

            txtBase2.ReadOnly = False
            txtIVA2.ReadOnly = False
            txtImporteIVA2.ReadOnly = False
            txtImporte2.ReadOnly = False
            chkISP2.Enabled = True

            txtBase3.ReadOnly = False
            txtIVA3.ReadOnly = False
            txtImporteIVA3.ReadOnly = False
            txtImporte3.ReadOnly = False
            chkISP3.Enabled = True
            txtTotalFactura.ReadOnly = False

            TxtProceso.ReadOnly = False

            TxtCodPago.ReadOnly = False
            TxtNomPago.ReadOnly = False

            txtPaisIBAN.ReadOnly = False
            txtDcIBAN.ReadOnly = False

            TxtCuenta1.ReadOnly = False
            TxtCuenta2.ReadOnly = False
            TxtCuenta3.ReadOnly = False
            TxtCuenta4.ReadOnly = False

            TxtRecibo.ReadOnly = False
            TxtVto.ReadOnly = False
            DTPVto.Enabled = True

            ' The serie and invoice-number lookups are only for finding existing invoices, so they
            ' are off while editing; the payment and receipt lookups stay available.
            BtnSerie.Enabled = False
            BtnNumFac.Enabled = False
            BtnCodPago.Enabled = True
            BtnNomPago1.Enabled = True
            BtnNomPago2.Enabled = True
            BtnRecibo.Enabled = True

            rbAbonos.Enabled = True
            rbCargo.Enabled = True
            rbElectrica.Enabled = True
            rbFoto.Enabled = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class
