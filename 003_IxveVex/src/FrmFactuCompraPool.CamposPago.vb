' Handles the payment, bank-account, receipt and due-date fields of this form and its provider
' search grid. Pressing Enter in a field moves focus to the next one with its text selected. The
' path runs from the payment code through the four account fields, the receipt and the due date to
' the toolbar's Guardar item. Other keys in numeric fields are screened through compruebaNumero.
' Leave handlers normalise the typed values and look up related rows in SQL Server through the db
' connection and the shared CmdAux, daAux and dtAux objects, dropping those references afterwards.
' The two provider buttons share one GridBuscar grid, and its screen position records which button
' last opened it.
Imports System.Data.SqlClient
Partial Public Class FrmFactuCompraPool
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Enter (character code 13) jumps to txtPaisIBAN with its whole text selected, so typing
    ''' replaces it. Setting Handled stops the key from being processed further. Any other key is
    ''' discarded when compruebaNumero returns 0 for its character code.
    ''' </summary>
    Private Sub TxtCodPago_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtCodPago.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                txtPaisIBAN.Focus()
                txtPaisIBAN.SelectionStart = 0
                txtPaisIBAN.SelectionLength = Len(txtPaisIBAN.Text)
                e.Handled = True
            Else
                If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the description of the typed payment code for the current company (CodigoEmpresa)
    ''' in Tablafpago and shows it in TxtNomPago. An empty code just clears the description.
    ''' </summary>
    Private Sub TxtCodPago_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtCodPago.Leave
        Try
            If TxtCodPago.Text <> "" Then
                CmdAux = New SqlClient.SqlCommand("Select [FPA-TEXT] FROM Tablafpago where [fpa-emp]=@empresa and [fpa-cod]=@cod", db)
                CmdAux.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                ' Integer.Parse throws on text that is not a whole number, such as pasted letters.
                ' The Catch then shows the message and both fields keep their current text.
                CmdAux.Parameters.Add("@Cod", SqlDbType.Int).Value = Integer.Parse(TxtCodPago.Text)

                daAux = New SqlClient.SqlDataAdapter(CmdAux)
                dtAux = New DataTable
                daAux.Fill(dtAux)
                ' A row that exists but has a NULL description yields an empty name rather than
                ' the text form of DBNull.
                If dtAux.Rows.Count > 0 Then
                    If dtAux.Rows(0).Item("fpa-text") IsNot System.DBNull.Value Then
                        TxtNomPago.Text = dtAux.Rows(0).Item("Fpa-text").ToString
                    Else
                        TxtNomPago.Text = ""
                    End If
                Else
                    ' The code has no row, so both fields are cleared and focus is sent back to
                    ' the code box.
                    TxtCodPago.Text = ""
                    TxtNomPago.Text = ""
                    TxtCodPago.Focus()
                End If
                ' Dropping the shared references means the next lookup that uses CmdAux, daAux or
                ' dtAux builds fresh objects instead of reusing these.
                CmdAux = Nothing : daAux = Nothing : dtAux = Nothing


            Else
                TxtNomPago.Text = ""
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    ''' <summary>
    ''' The name field accepts any key. Only Enter is intercepted, and it moves focus to the first
    ''' account field.
    ''' </summary>
    Private Sub TxtNomPago_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtNomPago.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                TxtCuenta1.Focus()
                TxtCuenta1.SelectionStart = 0
                TxtCuenta1.SelectionLength = Len(TxtCuenta1.Text)
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' The Enter-and-digit pattern continues across the account fields in the order TxtCuenta1,
    ''' TxtCuenta2, TxtCuenta3, TxtCuenta4, then TxtRecibo.
    ''' </summary>
    Private Sub TxtCuenta1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtCuenta1.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                TxtCuenta2.Focus()
                TxtCuenta2.SelectionStart = 0
                TxtCuenta2.SelectionLength = Len(TxtCuenta2.Text)
                e.Handled = True
            Else
                If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtCuenta1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtCuenta1.Leave
        Try
            If TxtCuenta1.Text <> "" Then
                ' Pads to four digits, so "12" becomes "0012". PadLeft leaves text that is already
                ' four or more characters long as it is.
                TxtCuenta1.Text = TxtCuenta1.Text.PadLeft(4, "0"c)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtCuenta2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtCuenta2.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                TxtCuenta3.Focus()
                TxtCuenta3.SelectionStart = 0
                TxtCuenta3.SelectionLength = Len(TxtCuenta3.Text)
                e.Handled = True
            Else
                If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtCuenta3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtCuenta3.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                TxtCuenta4.Focus()
                TxtCuenta4.SelectionStart = 0
                TxtCuenta4.SelectionLength = Len(TxtCuenta4.Text)
                e.Handled = True
            Else
                If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtCuenta4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtCuenta4.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                TxtRecibo.Focus()
                TxtRecibo.SelectionStart = 0
                TxtRecibo.SelectionLength = Len(TxtRecibo.Text)
                e.Handled = True
            Else
                If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtCuenta2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtCuenta2.Leave
        Try
            If TxtCuenta2.Text <> "" Then
                ' Uses the same four-digit padding as the first account part, so "987" becomes
                ' "0987".
                TxtCuenta2.Text = TxtCuenta2.Text.PadLeft(4, "0"c)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtCuenta3_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtCuenta3.Leave
        Try
            If TxtCuenta3.Text <> "" Then
                ' Pads to two digits, so "7" becomes "07". TxtCuenta4_Leave overwrites this value
                ' once a full account number is entered.
                TxtCuenta3.Text = TxtCuenta3.Text.PadLeft(2, "0"c)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' After padding, TxtCuenta3 is recomputed from parts 1, 2 and 4 through CALCULA_DC. Parts 1
    ''' and 2 are used as they currently stand, so they are padded only if their own Leave handlers
    ''' have already run.
    ''' </summary>
    Private Sub TxtCuenta4_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtCuenta4.Leave
        Try
            If TxtCuenta4.Text <> "" Then
                ' Pads to ten digits, so "12345" becomes "0000012345".
                TxtCuenta4.Text = TxtCuenta4.Text.PadLeft(10, "0"c)
                If Len(TxtCuenta4.Text) < 10 Then
                    MessageBox.Show("El número de la cuenta corriente debe tener 10 dígitos", "Welnerio")
                    TxtCuenta4.Focus()
                    TxtCuenta4.SelectionStart = 0
                    TxtCuenta4.SelectionLength = Len(TxtCuenta4.Text)
                Else
                    'ACTUALIZO EL DC
                    TxtCuenta3.Text = CALCULA_DC(TxtCuenta1.Text, TxtCuenta2.Text, TxtCuenta4.Text)

                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves on to the due date. Other keys pass only if compruebaNumero accepts them.
    ''' </summary>
    Private Sub TxtRecibo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtRecibo.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                TxtVto.Focus()
                TxtVto.SelectionStart = 0
                TxtVto.SelectionLength = Len(TxtVto.Text)
                e.Handled = True
            Else
                If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' The lookup runs only while Primero is disabled. Otherwise, leaving the receipt field does
    ''' nothing.
    ''' </summary>
    Private Sub TxtRecibo_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtRecibo.Leave
        Try
            If Primero.Enabled = False Then
                If TxtRecibo.Text <> "" Then
                    ' With no provider entered, the receipt is matched by company and number
                    ' alone, and the first returned row is used. With a provider code present,
                    ' that code also has to match.
                    If TxtCodProv.Text = "" Then
                        CmdAux = New SqlClient.SqlCommand("Select Codigo_Proveedor,Fecha_Vencimiento from ReciboPagos where codigo_empresa=@empresa and numero_recibo=@recibo", db)
                        CmdAux.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                        CmdAux.Parameters.Add("@Recibo", SqlDbType.Int).Value = TxtRecibo.Text.ToString
                        daAux = New SqlClient.SqlDataAdapter(CmdAux)
                        dtAux = New DataTable
                        daAux.Fill(dtAux)
                    Else
                        CmdAux = New SqlClient.SqlCommand("Select Codigo_Proveedor,Fecha_Vencimiento from ReciboPagos where codigo_empresa=@empresa and Numero_recibo=@recibo and codigo_proveedor=@proveedor", db)
                        CmdAux.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                        CmdAux.Parameters.Add("@Recibo", SqlDbType.Int).Value = TxtRecibo.Text.ToString
                        CmdAux.Parameters.Add("@proveedor", SqlDbType.Int).Value = TxtCodProv.Text.ToString
                        daAux = New SqlClient.SqlDataAdapter(CmdAux)
                        dtAux = New DataTable
                        daAux.Fill(dtAux)
                    End If
                    If dtAux.Rows.Count > 0 Then
                        If dtAux.Rows(0).Item("Fecha_vencimiento") IsNot System.DBNull.Value Then
                            ' The due date is shown as two-digit day, two-digit month and
                            ' four-digit year, then copied into DTPVto so the picker and the text
                            ' agree.
                            TxtVto.Text = Format(CDate(dtAux.Rows(0).Item("Fecha_Vencimiento")), "dd/MM/yyyy")
                            DTPVto.Text = TxtVto.Text
                        Else
                            TxtVto.Text = ""
                        End If
                        ' An empty provider field is filled from the receipt's row.
                        ' TxtCodProv_Leave is then called directly, so the same processing runs as
                        ' when the user leaves that field by hand.
                        If TxtCodProv.Text = "" Then
                            TxtCodProv.Text = dtAux.Rows(0).Item("Codigo_Proveedor").ToString
                            TxtCodProv_Leave(sender, e)
                        End If
                    Else
                        ' When no receipt matches, the number and due date are cleared and the
                        ' picker falls back to the current date.
                        TxtRecibo.Text = ""
                        TxtVto.Text = ""
                        DTPVto.Text = Format(Now(), "dd/MM/yyyy")
                    End If
                    CmdAux = Nothing : daAux = Nothing : dtAux = Nothing

                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Enter selects the toolbar's Guardar item only while that button is enabled, but the key is
    ''' swallowed either way. "/" reaches the empty branch and is left unhandled, so the separator
    ''' can be typed. Every other key is screened by compruebaNumero.
    ''' </summary>
    Private Sub TxtVto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtVto.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                If Guardar.Enabled Then
                    ToolBar.Focus()
                    ToolBar.Items("Guardar").Select()
                End If
                e.Handled = True
            ElseIf e.KeyChar = "/" Then

            Else
                If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' IsDate and CDate parse the text according to the current culture. A valid entry is rewritten
    ''' in day/month/year form and copied to DTPVto. An invalid one shows a message and returns
    ''' focus with the text selected, so the user stays until the field parses or is emptied.
    ''' </summary>
    Private Sub TxtVto_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtVto.Leave
        Try
            If TxtVto.Text <> "" Then
                If IsDate(TxtVto.Text) Then
                    TxtVto.Text = Format(CDate(TxtVto.Text), "dd/MM/yyyy")
                    DTPVto.Text = TxtVto.Text
                Else
                    MessageBox.Show("La Fecha no es correcta", "Welnerio")
                    TxtVto.Focus()
                    TxtVto.SelectionStart = 0
                    TxtVto.SelectionLength = Len(TxtVto.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Branches on the upper-cased Name of the sending picker, so one routine can copy the chosen
    ''' value of DTPFechaFac, DTPDesde, DTPHasta or DTPVto into its matching text box in
    ''' day/month/year form.
    ''' </summary>
    Private Sub DTPFechaFac_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DTPFechaFac.CloseUp
        Try
            If CType(sender, DateTimePicker).Name.ToUpper = "DTPFECHAFAC" Then
                TxtFechaFac.Text = Format(CDate(DTPFechaFac.Text), "dd/MM/yyyy")

            ElseIf CType(sender, DateTimePicker).Name.ToUpper = "DTPDESDE" Then
                TxtDesde.Text = Format(CDate(DTPDesde.Text), "dd/MM/yyyy")
                ' Picking a start date also sets the end date when none is entered yet or when
                ' Alta is True, so the range starts out as a single day.
                If TxtHasta.Text = "" Or Alta = True Then
                    TxtHasta.Text = TxtDesde.Text
                    DTPHasta.Text = DTPDesde.Text
                End If
            ElseIf CType(sender, DateTimePicker).Name.ToUpper = "DTPHASTA" Then
                TxtHasta.Text = Format(CDate(DTPHasta.Text), "dd/MM/yyyy")
            ElseIf CType(sender, DateTimePicker).Name.ToUpper = "DTPVTO" Then
                TxtVto.Text = Format(CDate(DTPVto.Text), "dd/MM/yyyy")
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the search grid. A click while the grid is visible at (95,111) hides it. Otherwise
    ''' the grid is resized, relabelled, refilled and shown at that spot. The position is what
    ''' distinguishes this button's grid from the one BtnNomProv1_Click opens at (96,111).
    ''' </summary>
    Private Sub BtnCodProv_Click(sender As System.Object, e As System.EventArgs) Handles BtnCodProv.Click
        Try
            If GridBuscar.Visible = True And GridBuscar.Location.X = 95 And GridBuscar.Location.Y = 111 Then
                GridBuscar.Visible = False
            Else
                GridBuscar.Width = 486
                GridBuscar.Splits(0).DisplayColumns(1).Visible = True
                GridBuscar.Columns(1).NumberFormat = ""
                GridBuscar.Splits(0).DisplayColumns(0).Width = 80
                GridBuscar.Splits(0).DisplayColumns(0).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
                GridBuscar.Splits(0).DisplayColumns(1).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Near

                GridBuscar.Location = New System.Drawing.Point(95, 111)

                GridBuscar.Columns(0).Caption = "Proveedor"
                GridBuscar.Columns(1).Caption = "Nombre"
                GridBuscar.Columns(1).NumberFormat = ""

                ' With Primero enabled, the list holds only providers that appear in
                ' PoolComprasFacturasDatos for the company, without duplicates and ordered by
                ' code. Because of the left join, a code with no TablaProveedores row still
                ' appears, just with an empty name. Otherwise every provider of the company in
                ' TablaProveedores is listed.
                If Primero.Enabled = True Then
                    cmdBuscar = New SqlClient.SqlCommand("Select distinct PoolComprasFacturasDatos.Proveedor,[TablaProveedores].[pro-raz] from PoolComprasFacturasDatos left join [TablaProveedores] on PoolComprasFacturasDatos.empresa=[TablaProveedores].[pro-emp] and PoolComprasFacturasDatos.Proveedor=[TablaProveedores].[pro-cod] where PoolComprasFacturasDatos.empresa=@empresa order by PoolComprasFacturasDatos.Proveedor", db)
                    ' The DataField values must match the column names returned by whichever query
                    ' was chosen, because the grid binds its columns by those names.
                    GridBuscar.Columns(0).DataField = "Proveedor"
                    GridBuscar.Columns(1).DataField = "pro-raz"

                Else
                    GridBuscar.Columns(0).DataField = "pro-cod"
                    GridBuscar.Columns(1).DataField = "pro-raz"
                    cmdBuscar = New SqlClient.SqlCommand("Select [pro-cod],[pro-raz] from TablaProveedores where [pro-emp]=@empresa order by [pro-cod]", db)
                End If

                ' The company parameter is added after the branch because both queries filter on
                ' it.
                cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                daBuscar = New SqlClient.SqlDataAdapter(cmdBuscar)
                dtBuscar = New DataTable
                daBuscar.Fill(dtBuscar)
                ' Binding a freshly filled DataTable replaces the grid's previous contents, so
                ' rows from the other search do not linger.
                GridBuscar.SetDataBinding(dtBuscar, "", True)
                GridBuscar.Visible = True
                GridBuscar.BringToFront()
                GridBuscar.Focus()

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' This is a name-ordered version of the provider search. When TxtNomProv holds text, only
    ''' providers whose name contains that text are listed, and a blank box lists them all. Apart
    ''' from the position used for the toggle, the grid setup matches BtnCodProv_Click.
    ''' </summary>
    Private Sub BtnNomProv1_Click(sender As System.Object, e As System.EventArgs)
        Try
            If GridBuscar.Visible = True And GridBuscar.Location.X = 96 And GridBuscar.Location.Y = 111 Then
                GridBuscar.Visible = False
            Else
                GridBuscar.Columns(0).Caption = "Proveedor"
                GridBuscar.Columns(1).Caption = "Nombre"

                GridBuscar.Location = New System.Drawing.Point(96, 111)
                GridBuscar.Width = 486
                GridBuscar.Splits(0).DisplayColumns(1).Visible = True
                GridBuscar.Columns(1).NumberFormat = ""
                GridBuscar.Splits(0).DisplayColumns(0).Width = 80
                GridBuscar.Splits(0).DisplayColumns(0).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
                GridBuscar.Splits(0).DisplayColumns(1).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Near
                If Primero.Enabled = True Then
                    If Trim(TxtNomProv.Text) = "" Then
                        cmdBuscar = New SqlClient.SqlCommand("Select distinct PoolComprasFacturasDatos.Proveedor,[TablaProveedores].[pro-raz] from PoolComprasFacturasDatos left join [TablaProveedores] on PoolComprasFacturasDatos.empresa=[TablaProveedores].[pro-emp] and PoolComprasFacturasDatos.Proveedor=[TablaProveedores].[pro-cod] where PoolComprasFacturasDatos.empresa=@empresa order by [TablaProveedores].[pro-raz]", db)
                    Else
                        ' The typed name is passed as a parameter and wrapped in wildcards on both
                        ' sides. For example, "SUR" matches any name containing SUR anywhere, with
                        ' case handling left to the database collation.
                        cmdBuscar = New SqlClient.SqlCommand("Select distinct PoolComprasFacturasDatos.Proveedor,[TablaProveedores].[pro-raz] from PoolComprasFacturasDatos left join [TablaProveedores] on PoolComprasFacturasDatos.empresa=[TablaProveedores].[pro-emp] and PoolComprasFacturasDatos.Proveedor=[TablaProveedores].[pro-cod] where PoolComprasFacturasDatos.empresa=@empresa and [pro-raz] like '%' + @Nombre + '%' order by [TablaProveedores].[pro-raz]", db)
                        cmdBuscar.Parameters.Add("@Nombre", SqlDbType.NVarChar).Value = TxtNomProv.Text.Trim
                    End If
                    GridBuscar.Columns(0).DataField = "Proveedor"
                    GridBuscar.Columns(1).DataField = "pro-raz"
                Else
                    GridBuscar.Columns(0).DataField = "pro-cod"
                    GridBuscar.Columns(1).DataField = "pro-raz"
                    If Trim(TxtNomProv.Text) = "" Then
                        cmdBuscar = New SqlClient.SqlCommand("Select [pro-cod],[pro-raz] from TablaProveedores where [pro-emp]=@empresa order by [pro-raz]", db)
                    Else
                        cmdBuscar = New SqlClient.SqlCommand("Select [pro-cod],[pro-raz] from TablaProveedores where [pro-emp]=@empresa and [pro-raz] like '%' + @Nombre + '%' order by [pro-raz]", db)
                        cmdBuscar.Parameters.Add("@Nombre", SqlDbType.NVarChar).Value = TxtNomProv.Text.Trim
                    End If
                End If

                ' The company parameter goes on last for every query. @Nombre is added only in the
                ' branches whose SQL refers to it.
                cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                daBuscar = New SqlClient.SqlDataAdapter(cmdBuscar)
                dtBuscar = New DataTable
                daBuscar.Fill(dtBuscar)
                GridBuscar.SetDataBinding(dtBuscar, "", True)
                GridBuscar.Visible = True
                GridBuscar.BringToFront()
                GridBuscar.Focus()
            End If

        Catch ex As Exception
            ' As in the other handlers, any failure during the query or the grid setup is reported
            ' in a message box, and the grid keeps whatever state it had reached.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
End Class
