' Handles the fields of a supplier purchase-invoice form: it resets them, moves focus from field
' to field on Enter, filters keys, and checks or fills values when a field loses focus. The form
' works in two modes, chosen by whether the Primero control is enabled. When Primero is enabled,
' leaving the supplier, series or invoice box looks the value up in PoolComprasFacturasDatos,
' calls CargarNavegacion, moves iMover to the first matching dtMover row and calls Mostrardatos.
' Otherwise, leaving the supplier box reads TablaProveedores to fill the name, and while Alta is
' True it also fills the payment code and account boxes. All of these handlers share CmdAux,
' daAux, dtAux, db and CodigoEmpresa.
Imports System.Data.SqlClient
Partial Public Class FrmFactuCompraPool
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clears every text box, unticks the ISP and IE boxes of the three rows, and selects the first
    ''' item of both combos. If a combo has no items, setting SelectedIndex to 0 throws, and the
    ''' Catch shows the message.
    ''' </summary>
    Private Sub Inicializar()
        Try
            TxtCodProv.Text = ""
            TxtNomProv.Text = ""
            TxtSerie.Text = ""
            TxtFactura.Text = ""
            ComboTipo.SelectedIndex = 0
            TxtFechaFac.Text = ""
            ' The text box is emptied but the picker is given today's date as a dd/MM/yyyy string,
            ' so the two do not match until TxtFechaFac_Leave copies a typed date across.
            DTPFechaFac.Text = Format(Now, "dd/MM/yyyy")
            TxtDesde.Text = ""
            DTPDesde.Text = Format(Now, "dd/MM/yyyy")
            TxtHasta.Text = ""
            DTPHasta.Text = Format(Now, "dd/MM/yyyy")
            TxtPerAño.Text = ""
            TxtPerMes.Text = ""
            ComboTipoFac.SelectedIndex = 0
            txtBase1.Text = ""
            txtIVA1.Text = ""
            txtImporteIVA1.Text = ""
            txtImporte1.Text = ""
            chkISP1.Checked = False
            chkIE1.Checked = False
            txtBase2.Text = ""
            txtIVA2.Text = ""
            txtImporteIVA2.Text = ""
            txtImporte2.Text = ""
            chkISP2.Checked = False
            chkIE2.Checked = False
            txtBase3.Text = ""
            txtIVA3.Text = ""
            txtImporteIVA3.Text = ""
            txtImporte3.Text = ""
            chkISP3.Checked = False
            chkIE3.Checked = False
            txtTotalFactura.Text = ""
            txtEC.Text = ""
            txtEV.Text = ""
            TxtProceso.Text = ""
            TxtCodPago.Text = ""
            TxtNomPago.Text = ""
            TxtRecibo.Text = ""
            TxtVto.Text = ""
            DTPVto.Text = Format(Now, "dd/MM/yyyy")
            TxtCuenta1.Text = ""
            TxtCuenta2.Text = ""
            TxtCuenta3.Text = ""
            TxtCuenta4.Text = ""
            ' These two radio buttons are checked on every reset, so a new entry always starts
            ' from them.
            rbCargo.Checked = True
            rbElectrica.Checked = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
    ''' <summary>
    ''' Enter moves to the next field and selects its text, so typing replaces it. When Primero is
    ''' disabled, that next field is ComboTipo; when it is enabled, the type combo is skipped and
    ''' focus goes to TxtSerie.
    ''' </summary>
    Private Sub TxtCodProv_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtCodProv.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                If Primero.Enabled = False Then
                    ComboTipo.Focus()
                    ComboTipo.SelectionStart = 0
                    ComboTipo.SelectionLength = Len(ComboTipo.Text)
                Else
                    TxtSerie.Focus()
                    TxtSerie.SelectionStart = 0
                    TxtSerie.SelectionLength = Len(TxtSerie.Text)
                End If
                e.Handled = True
            End If
            ' This check also runs for Enter, after the focus move above. Any key for which
            ' compruebaNumero returns 0 is swallowed, which keeps the box to keys that
            ' compruebaNumero accepts.
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    Private Sub Salir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Salir.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Runs when focus leaves the supplier box. An empty box only clears the name. Otherwise the
    ''' work depends on the mode, as the branches below show.
    ''' </summary>
    Private Sub TxtCodProv_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtCodProv.Leave
        Try

            If TxtCodProv.Text <> "" Then
                If Primero.Enabled Then
                    If dtMover.Rows.Count > 0 Then
                        ' A lookup runs only if the typed code differs from the supplier of the
                        ' current row. This compares raw text, so typing 007 while the row holds 7
                        ' still runs the query.
                        If dtMover.Rows(iMover)("Proveedor").ToString <> TxtCodProv.Text Then

                            CmdAux = New SqlCommand("Select Proveedor from PoolComprasFacturasDatos where empresa=@empresa and Proveedor=@proveedor", db)
                            CmdAux.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                            ' Integer.Parse throws if the text is not numeric or does not fit in
                            ' an Int32, and the Catch at the end reports it.
                            CmdAux.Parameters.Add("@Proveedor", SqlDbType.Int).Value = Integer.Parse(TxtCodProv.Text)
                            daAux = New SqlDataAdapter(CmdAux)
                            dtAux = New DataTable
                            daAux.Fill(dtAux)
                            ' The query only proves that the company has invoices from this
                            ' supplier. Then CargarNavegacion runs, and the loop below finds the
                            ' supplier's position in dtMover.
                            If dtAux.Rows.Count > 0 Then
                                CmdAux = Nothing
                                daAux = Nothing
                                dtAux = Nothing
                                CargarNavegacion()
                                iMover = 0
                                For Each Fila As DataRow In dtMover.Rows
                                    ' Both sides go through string form, and the typed side is
                                    ' parsed to an integer first, so leading zeros are dropped:
                                    ' typed 007 becomes 7 and matches a row whose PROVEEDOR is 7.
                                    If Fila.Item("PROVEEDOR").ToString = Integer.Parse(TxtCodProv.Text).ToString Then
                                        Exit For
                                    End If
                                    iMover = iMover + 1
                                Next
                                ' Mostrardatos runs with iMover set to the index of the first
                                ' matching row, counted from 0.
                                Mostrardatos()
                            Else
                                ' If the supplier has no invoices, the box is set back to the
                                ' supplier of the current row and keeps focus.
                                TxtCodProv.Text = dtMover.Rows(iMover)("proveedor").ToString
                                TxtCodProv.Focus()
                            End If
                            CmdAux = Nothing
                            daAux = Nothing
                            dtAux = Nothing
                        End If
                    Else
                        ' With no rows to browse, any typed code is cleared.
                        TxtCodProv.Text = ""
                    End If
                Else
                    ' In the mode where Primero is disabled, the supplier's name, payment code and
                    ' account code are read from TablaProveedores for this company.
                    CmdAux = New SqlCommand("Select [pro-raz],[pro-pag],[pro-codigocuenta] from TablaProveedores " & _
                                            "where [pro-emp]=@empresa and [pro-cod]=@proveedor", db)
                    CmdAux.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                    CmdAux.Parameters.Add("@proveedor", SqlDbType.Int).Value = Integer.Parse(TxtCodProv.Text)
                    daAux = New SqlDataAdapter(CmdAux)
                    dtAux = New DataTable
                    daAux.Fill(dtAux)
                    If dtAux.Rows.Count > 0 Then
                        ' A NULL name gives an empty box. Without the DBNull check, ToString would
                        ' also give an empty string, so the check only makes the intent explicit.
                        If dtAux.Rows(0)("pro-raz") IsNot DBNull.Value Then TxtNomProv.Text = dtAux.Rows(0)("pro-raz").ToString Else TxtNomProv.Text = ""
                        ' The payment code and account are filled only while Alta is True.
                        ' Otherwise only the name is refreshed, and payment and account keep what
                        ' they showed.
                        If Alta = True Then
                            If dtAux.Rows(0)("pro-pag") IsNot DBNull.Value Then TxtCodPago.Text = dtAux.Rows(0)("pro-pag").ToString Else TxtCodPago.Text = ""
                            If dtAux.Rows(0)("pro-codigocuenta") IsNot DBNull.Value Then
                                ' Only a 20-character code is split, into 4, 4, 2 and 10
                                ' characters, taken at offsets 0, 4, 8 and 10. A non-null code of
                                ' any other length leaves the four account boxes as they were
                                ' rather than clearing them.
                                If dtAux.Rows(0)("pro-codigocuenta").ToString.Length = 20 Then
                                    TxtCuenta1.Text = dtAux.Rows(0)("pro-codigocuenta").ToString.Substring(0, 4)
                                    TxtCuenta2.Text = dtAux.Rows(0)("pro-codigocuenta").ToString.Substring(4, 4)
                                    TxtCuenta3.Text = dtAux.Rows(0)("pro-codigocuenta").ToString.Substring(8, 2)
                                    TxtCuenta4.Text = dtAux.Rows(0)("pro-codigocuenta").ToString.Substring(10, 10)
                                End If
                            Else
                                TxtCuenta1.Text = ""
                                TxtCuenta2.Text = ""
                                TxtCuenta3.Text = ""
                                TxtCuenta4.Text = ""
                            End If
                        End If
                        ' Calls the Leave handler of the payment-code box directly, with Nothing
                        ' for the event args, so that it reacts to the payment code that may just
                        ' have been set.
                        TxtCodPago_Leave(TxtCodPago, Nothing)
                    Else
                        ' An unknown supplier code clears both code and name and sends focus back,
                        ' so the user has to enter a valid code.
                        TxtCodProv.Text = ""
                        TxtNomProv.Text = ""
                        TxtCodProv.Focus()
                    End If
                    CmdAux = Nothing
                    daAux = Nothing
                    dtAux = Nothing
                End If
            Else
                TxtNomProv.Text = ""

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' The name box follows the same Enter routing as the code box, but applies no key filter.
    ''' </summary>
    Private Sub TxtNomProv_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtNomProv.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                If Primero.Enabled = False Then
                    ComboTipo.Focus()
                    ComboTipo.SelectionStart = 0
                    ComboTipo.SelectionLength = Len(ComboTipo.Text)
                Else
                    TxtSerie.Focus()
                    TxtSerie.SelectionStart = 0
                    TxtSerie.SelectionLength = Len(TxtSerie.Text)
                End If
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Typing C selects item 0 and L selects item 1. Every key is marked handled below, so the
    ''' combo never takes typed text, and any other letter does nothing.
    ''' </summary>
    Private Sub ComboTipo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboTipo.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                TxtSerie.Focus()
                TxtSerie.SelectionStart = 0
                TxtSerie.SelectionLength = Len(TxtSerie.Text)
                e.Handled = True
            End If
            If e.KeyChar = "c" Or e.KeyChar = "C" Then
                ComboTipo.SelectedIndex = 0
            ElseIf e.KeyChar = "l" Or e.KeyChar = "L" Then
                ComboTipo.SelectedIndex = 1
            End If
            ' This runs for every key, including Enter and keys not matched above.
            e.Handled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' Enter moves to the invoice-number box. The supplier check below runs after that move, so
    ''' with no supplier in the browsing mode, focus ends on TxtCodProv and the key is swallowed.
    ''' </summary>
    Private Sub TxtSerie_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtSerie.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                TxtFactura.Focus()
                TxtFactura.SelectionStart = 0
                TxtFactura.SelectionLength = Len(TxtFactura.Text)
                e.Handled = True
            End If
            If Primero.Enabled = True And TxtCodProv.Text = "" Then
                MessageBox.Show("Debe seleccionar un Proveedor", "Welnerio")
                e.Handled = True
                TxtCodProv.Focus()
                Exit Sub
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
    ''' <summary>
    ''' Works only in the browsing mode, with a non-empty series and rows to browse. Nothing is
    ''' looked up when the series equals the one in the current row.
    ''' </summary>
    Private Sub TxtSerie_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtSerie.Leave
        Try
            If Primero.Enabled Then
                If TxtSerie.Text <> "" Then
                    If dtMover.Rows.Count > 0 Then
                        If dtMover.Rows(iMover)("Serie").ToString <> TxtSerie.Text Then
                            ' The query filters on supplier and series, so Integer.Parse on the
                            ' supplier box throws on non-numeric text, and the Catch reports it.
                            CmdAux = New SqlCommand("Select Serie from PoolComprasFacturasDatos where empresa=@empresa and Proveedor=@proveedor and Serie=@serie", db)
                            CmdAux.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                            CmdAux.Parameters.Add("@Proveedor", SqlDbType.Int).Value = Integer.Parse(TxtCodProv.Text)
                            CmdAux.Parameters.Add("@Serie", SqlDbType.NVarChar).Value = TxtSerie.Text
                            daAux = New SqlDataAdapter(CmdAux)
                            dtAux = New DataTable
                            daAux.Fill(dtAux)
                            If dtAux.Rows.Count > 0 Then
                                CargarNavegacion()
                                iMover = 0
                                For Each Fila As DataRow In dtMover.Rows
                                    ' Here the series is matched ignoring case through ToUpper.
                                    ' Whether the SQL comparison above ignores case depends on the
                                    ' database collation.
                                    If Fila.Item("PROVEEDOR").ToString = Integer.Parse(TxtCodProv.Text).ToString And Fila.Item("serie").ToString.ToUpper = TxtSerie.Text.ToUpper Then
                                        Exit For
                                    End If
                                    iMover = iMover + 1
                                Next
                                Mostrardatos()
                            Else
                                ' A series with no invoices for this supplier is replaced by the
                                ' series of the current row, and the box keeps focus.
                                TxtSerie.Text = dtMover.Rows(iMover)("Serie").ToString
                                TxtSerie.Focus()
                            End If
                            CmdAux = Nothing
                            daAux = Nothing
                            dtAux = Nothing
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves to the invoice-date box. The checks below then require a supplier, and after it
    ''' a series, while Primero is enabled, sending focus back to the first one that is missing.
    ''' </summary>
    Private Sub TxtFactura_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtFactura.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                TxtFechaFac.Focus()
                TxtFechaFac.SelectionStart = 0
                TxtFechaFac.SelectionLength = Len(TxtFechaFac.Text)
                e.Handled = True
            End If
            If Primero.Enabled = True And TxtCodProv.Text = "" Then
                MessageBox.Show("Debe seleccionar un Proveedor", "Welnerio")
                e.Handled = True
                TxtCodProv.Focus()
                Exit Sub
            End If
            If Primero.Enabled = True And TxtSerie.Text = "" Then
                MessageBox.Show("Debe seleccionar una Serie", "Welnerio")
                e.Handled = True
                TxtSerie.Focus()
                Exit Sub
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
    ''' <summary>
    ''' Works like TxtSerie_Leave but adds the invoice number, so the search narrows to one invoice
    ''' of that supplier and series.
    ''' </summary>
    Private Sub TxtFactura_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtFactura.Leave
        Try
            If Primero.Enabled Then
                If TxtFactura.Text <> "" Then
                    If dtMover.Rows.Count > 0 Then
                        If dtMover.Rows(iMover)("NumeroFactura").ToString <> TxtFactura.Text Then
                            ' Only the row count is used, so the column selected does not matter.
                            CmdAux = New SqlCommand("Select Serie from PoolComprasFacturasDatos where empresa=@empresa and Proveedor=@proveedor and Serie=@serie and NumeroFactura=@Factura", db)
                            CmdAux.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                            CmdAux.Parameters.Add("@Proveedor", SqlDbType.Int).Value = Integer.Parse(TxtCodProv.Text)
                            CmdAux.Parameters.Add("@Serie", SqlDbType.NVarChar).Value = TxtSerie.Text
                            CmdAux.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = TxtFactura.Text
                            daAux = New SqlDataAdapter(CmdAux)
                            dtAux = New DataTable
                            daAux.Fill(dtAux)
                            If dtAux.Rows.Count > 0 Then
                                CargarNavegacion()
                                iMover = 0
                                For Each Fila As DataRow In dtMover.Rows
                                    ' All three keys must match, with series and number compared
                                    ' ignoring case and the supplier compared as a normalised
                                    ' integer string.
                                    If Fila.Item("PROVEEDOR").ToString = Integer.Parse(TxtCodProv.Text).ToString And Fila.Item("serie").ToString.ToUpper = TxtSerie.Text.ToUpper And Fila.Item("NumeroFactura").ToString.ToUpper = TxtFactura.Text.ToUpper Then
                                        Exit For
                                    End If
                                    iMover = iMover + 1
                                Next
                                Mostrardatos()
                            Else
                                ' If no such invoice exists, the number of the current row is put
                                ' back and the box keeps focus.
                                TxtFactura.Text = dtMover.Rows(iMover)("NumeroFactura").ToString
                                TxtFactura.Focus()
                            End If
                            CmdAux = Nothing
                            daAux = Nothing
                            dtAux = Nothing
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Enter exits before the filter, so it is never swallowed. A slash is let through as the date
    ''' separator, and every other key goes through compruebaNumero.
    ''' </summary>
    Private Sub TxtFechaFac_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtFechaFac.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                TxtDesde.Focus()
                TxtDesde.SelectionStart = 0
                TxtDesde.SelectionLength = Len(TxtDesde.Text)
                e.Handled = True
                Exit Sub
            End If
            If e.KeyChar = "/" Then Exit Sub
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
    ''' <summary>
    ''' A date that IsDate accepts, under the current culture, is rewritten as dd/MM/yyyy, which
    ''' adds leading zeros to day and month, and is copied to the picker. A rejected date keeps
    ''' focus with its text selected. An empty box is left alone.
    ''' </summary>
    Private Sub TxtFechaFac_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtFechaFac.Leave
        Try
            If TxtFechaFac.Text <> "" Then
                If IsDate(TxtFechaFac.Text) = True Then
                    TxtFechaFac.Text = Format(CDate(TxtFechaFac.Text), "dd/MM/yyyy")
                    DTPFechaFac.Text = TxtFechaFac.Text
                Else
                    MsgBox("La Fecha no es correcta")
                    TxtFechaFac.Focus()
                    TxtFechaFac.SelectionStart = 0
                    TxtFechaFac.SelectionLength = Len(TxtFechaFac.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Same key rules as the invoice-date box: Enter moves on to TxtHasta, a slash is allowed, and
    ''' other keys are filtered.
    ''' </summary>
    Private Sub TxtDesde_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtDesde.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                TxtHasta.Focus()
                TxtHasta.SelectionStart = 0
                TxtHasta.SelectionLength = Len(TxtHasta.Text)
                e.Handled = True
                Exit Sub
            End If
            If e.KeyChar = "/" Then Exit Sub
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtDesde_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtDesde.Leave
        Try
            If TxtDesde.Text <> "" Then
                If IsDate(TxtDesde.Text) = True Then
                    TxtDesde.Text = Format(CDate(TxtDesde.Text), "dd/MM/yyyy")
                    DTPDesde.Text = TxtDesde.Text
                    ' The end date is set to the start date when it is still empty, or always
                    ' while Alta is True, so a new entry covers a single day unless the user
                    ' changes the end date.
                    If TxtHasta.Text = "" Or Alta Then
                        TxtHasta.Text = TxtDesde.Text
                        DTPHasta.Text = DTPDesde.Text
                    End If
                Else
                    MessageBox.Show("La Fecha no es correcta", "Welnerio")
                    TxtDesde.Focus()
                    TxtDesde.SelectionStart = 0
                    TxtDesde.SelectionLength = Len(TxtDesde.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Enter moves to the period-year box. The slash and numeric rules match the other date boxes.
    ''' </summary>
    Private Sub TxtHasta_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtHasta.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                TxtPerAño.Focus()
                TxtPerAño.SelectionStart = 0
                TxtPerAño.SelectionLength = Len(TxtPerAño.Text)
                e.Handled = True
                Exit Sub
            End If
            If e.KeyChar = "/" Then Exit Sub
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
    ''' <summary>
    ''' Applies the same normalise-or-refocus check as the start date, but copies nothing to another
    ''' field.
    ''' </summary>
    Private Sub TxtHasta_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtHasta.Leave
        Try
            If TxtHasta.Text <> "" Then
                If IsDate(TxtHasta.Text) = True Then
                    TxtHasta.Text = Format(CDate(TxtHasta.Text), "dd/MM/yyyy")
                    DTPHasta.Text = TxtHasta.Text
                Else
                    MsgBox("La Fecha no es correcta")
                    TxtHasta.Focus()
                    TxtHasta.SelectionStart = 0
                    TxtHasta.SelectionLength = Len(TxtHasta.Text)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Year and month take only keys that compruebaNumero accepts. Enter is handled before the
    ''' filter and moves along to TxtPerMes, then TxtProceso.
    ''' </summary>
    Private Sub TxtPerAño_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtPerAño.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                TxtPerMes.Focus()
                TxtPerMes.SelectionStart = 0
                TxtPerMes.SelectionLength = Len(TxtPerMes.Text)
                e.Handled = True
                Exit Sub
            End If
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtPerMes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtPerMes.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                TxtProceso.Focus()
                TxtProceso.SelectionStart = 0
                TxtProceso.SelectionLength = Len(TxtProceso.Text)
                e.Handled = True
                Exit Sub
            End If
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Enter moves to the invoice-type combo without selecting any text, and all other keys reach
    ''' the box unfiltered.
    ''' </summary>
    Private Sub TxtProceso_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtProceso.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                ComboTipoFac.Focus()
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves to the first taxable base and selects it. O, S and C choose items 0, 1 and 2,
    ''' and every other key is swallowed, so the combo only changes through these letters or the
    ''' mouse.
    ''' </summary>
    Private Sub ComboTipoFac_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboTipoFac.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                e.Handled = True
                txtBase1.Focus()
                txtBase1.SelectionStart = 0
                txtBase1.SelectionLength = Len(txtBase1.Text)
                Exit Sub
            End If
            If e.KeyChar = "o" Or e.KeyChar = "O" Then
                ComboTipoFac.SelectedIndex = 0
            ElseIf e.KeyChar = "s" Or e.KeyChar = "S" Then
                ComboTipoFac.SelectedIndex = 1
            ElseIf e.KeyChar = "c" Or e.KeyChar = "C" Then
                ComboTipoFac.SelectedIndex = 2
            End If
            e.Handled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


End Class
