' Shows the line detail and totals of the purchase invoice selected on the form, and wires up
' keyboard navigation and a transfer panel. Moving the row in gridGen moves GridGen1 to the same
' row through its bookmark. MostrarLineas reads the invoice key from GridGen1 and the company from
' CodigoEmpresa, loads the lines into GridLineas and fills the sums into TxtSuma1 and TxtSuma2. It
' runs whenever the second tab of Tab1 is clicked. Most handlers catch exceptions and show the
' message in a box instead of letting them propagate.
Imports System.Data.SqlClient

Partial Public Class FrmConsulFactuCompraEnergia
    Inherits System.Windows.Forms.Form




    ''' <summary>
    ''' Columns 2 to 4 show numbers with thousands grouping and two decimals, for example "1234.5"
    ''' becomes "1,234.50" (separators follow the current culture); "0" is shown blank and empty
    ''' text is left as is. Text that CDbl cannot convert raises an error that ends up in the
    ''' message box.
    ''' </summary>
    Private Sub GridLineas_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles GridLineas.FormatText
        Try
            If e.ColIndex = 2 Or e.ColIndex = 3 Or e.ColIndex = 4 Then
                If e.Value <> "" Then
                    If e.Value <> "0" Then
                        e.Value = Format(CDbl(e.Value), "###,##0.00")
                    Else
                        e.Value = ""
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub MostrarLineas()


        Try
            ' With no provider code on the selected row nothing is loaded, which also keeps
            ' Integer.Parse from failing on empty text.
            If GridGen1.Columns(0).Text.Trim() = "" Then
                Exit Sub
            End If

            ' TotalConcepto rounds the amount and its VAT separately before adding them, treating
            ' a null amount or rate as 0: amount 100.004 at 21% gives 100.00 + round(21.00084, 2)
            ' = 121.00. The inner join drops lines with no matching header row, while the left
            ' join keeps lines whose concept has no description.
            cmdLineas = New SqlCommand("Select PoolComprasFacturasLineas.Empresa,round(isnull(importe,0),2) + round((isnull(importe,0)*isnull(poolcomprasfacturasdatos.porcentajeIva,0)/100),2) as TotalConcepto,PoolComprasFacturasLineas.Proveedor,PoolComprasFacturasLineas.Serie,PoolComprasFacturasLineas.NumeroFactura,PoolComprasFacturasLineas.Linea,PoolComprasFacturasLineas.Concepto,PoolComprasFacturasLineas.EnergiaMwh,PoolComprasFacturasLineas.Precio,PoolComprasFacturasLineas.Importe,PoolCompraEnergiaConceptos.Descripcion " & _
                                    " from PoolComprasFacturasLineas inner join PoolComprasFacturasDatos on PoolComprasFacturasLineas.Empresa=PoolComprasFacturasDatos.Empresa and PoolComprasFacturasLineas.Proveedor=PoolComprasFacturasDatos.Proveedor and PoolComprasFacturasLineas.Serie=PoolComprasFacturasDatos.Serie and PoolComprasFacturasLineas.NumeroFactura=PoolComprasFacturasDatos.NumeroFactura left join PoolCompraEnergiaConceptos on PoolComprasFacturasLineas.empresa=PoolCompraEnergiaConceptos.empresa and PoolComprasFacturasLineas.Concepto=PoolCompraEnergiaConceptos.Concepto " & _
                                    " where PoolComprasFacturasLineas.empresa=@Empresa and PoolComprasFacturasLineas.Proveedor=@Proveedor and PoolComprasFacturasLineas.Serie=@Serie and PoolComprasFacturasLineas.NumeroFactura=@Factura " & _
                                    " order by PoolCompraEnergiaConceptos.Orden,PoolComprasFacturasLineas.Concepto,PoolComprasFacturasLineas.Linea", db)
            ' The key comes from GridGen1 columns 0 (provider), 2 (series) and 3 (invoice number),
            ' so it depends on GridGen1 sitting on the row chosen in gridGen.
            cmdLineas.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
            cmdLineas.Parameters.Add("@Proveedor", SqlDbType.Int).Value = Integer.Parse(GridGen1.Columns(0).Text.Trim)
            cmdLineas.Parameters.Add("@Serie", SqlDbType.NVarChar).Value = GridGen1.Columns(2).Text.Trim
            cmdLineas.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = GridGen1.Columns(3).Text.Trim

            ' A new table is filled and bound on every call, so the grid replaces the previous
            ' invoice's lines rather than adding to them.
            daLineas = New SqlDataAdapter(cmdLineas)
            dtLineas = New DataTable
            daLineas.Fill(dtLineas)
            GridLineas.SetDataBinding(dtLineas, "", True)

            ' Totals come straight from the lines table, with no header join and no VAT, so Suma2
            ' adds net amounts only.
            cmdAux = New SqlCommand("Select sum(isnull(Energiamwh,0)) as Suma1,sum(isnull(importe,0)) as Suma2 from PoolComprasFacturasLineas where PoolComprasFacturasLineas.empresa=@Empresa and PoolComprasFacturasLineas.Proveedor=@Proveedor and PoolComprasFacturasLineas.Serie=@Serie and PoolComprasFacturasLineas.NumeroFactura=@Factura  ", db)
            cmdAux.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
            cmdAux.Parameters.Add("@Proveedor", SqlDbType.Int).Value = GridGen1.Columns(0).Text.Trim
            cmdAux.Parameters.Add("@Serie", SqlDbType.NVarChar).Value = GridGen1.Columns(2).Text.Trim
            cmdAux.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = GridGen1.Columns(3).Text.Trim

            daAux = New SqlDataAdapter(cmdAux)
            dtAux = New DataTable
            daAux.Fill(dtAux)
            ' An aggregate query without GROUP BY returns one row even when no lines match, with
            ' NULL sums; both NULL and zero sums are shown as blank.
            If dtAux.Rows.Count > 0 Then
                If dtAux.Rows(0).Item("Suma1") IsNot DBNull.Value Then
                    If CDbl(dtAux.Rows(0).Item("Suma1")) <> 0 Then
                        TxtSuma1.Text = Format(CDbl(dtAux.Rows(0).Item("Suma1")), "###,##0.00")
                    Else
                        TxtSuma1.Text = ""
                    End If
                Else
                    TxtSuma1.Text = ""
                End If
                If dtAux.Rows(0).Item("Suma2") IsNot DBNull.Value Then
                    If CDbl(dtAux.Rows(0).Item("Suma2")) <> 0 Then
                        TxtSuma2.Text = Format(CDbl(dtAux.Rows(0).Item("Suma2")), "###,##0.00")
                    Else
                        TxtSuma2.Text = ""
                    End If
                Else
                    TxtSuma2.Text = ""
                End If
            Else
                TxtSuma1.Text = ""
                TxtSuma2.Text = ""
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    Private Sub Imprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Imprimir.Click

        Try


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub Tab1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tab1.Click
        Try
            ' Lines are reloaded on each click while the second tab is selected, so they follow
            ' whatever row is current at that moment.
            If Tab1.SelectedIndex = 1 Then
                MostrarLineas()
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub ComboTipo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboTipo.KeyPress
        Try
            ' Enter moves to TxtDesde and selects all its text, so typing replaces the old value;
            ' marking the key handled stops the Enter from reaching the combo.
            If Asc(e.KeyChar) = Keys.Enter Then
                TxtDesde.Focus()
                TxtDesde.SelectionStart = 0
                TxtDesde.SelectionLength = TxtDesde.Text.Length
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub ComboTipo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboTipo.SelectedIndexChanged
        Try
            ' Tipo keeps the last index applied, so Mostrardatos runs only on a real change and
            ' not when the same item is chosen again.
            If Tipo <> ComboTipo.SelectedIndex Then
                Tipo = ComboTipo.SelectedIndex
                Mostrardatos()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try


    End Sub

    Private Sub TxtNomProv_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtNomProv.KeyPress
        Try
            ' Enter moves focus from TxtNomProv to ComboTipo, which in turn moves on to TxtDesde.
            If Asc(e.KeyChar) = Keys.Enter Then
                ComboTipo.Focus()
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub GridBuscar_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles GridBuscar.KeyPress

        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                e.Handled = True
                ' Enter on the search grid behaves exactly like a double-click, passing the key
                ' event on as the event arguments.
                GridBuscar_DoubleClick(GridBuscar, e)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub GridGen_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles gridGen.RowColChange
        Try
            ' Copying the bookmark keeps GridGen1 on the same row as gridGen, which MostrarLineas
            ' relies on.
            GridGen1.Bookmark = gridGen.Bookmark

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub btnTraspaso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTraspaso.Click
        ' On an error the description is shown and Resume Next continues with the following
        ' statement, so the panel is still opened after a failing step.
        On Error GoTo L0
        LabelProgreso.Text = ""
        LabelProgreso.Refresh()
        txtCodDoc.Text = ""
        txtNomDoc.Text = ""
        txtCodPago.Text = ""
        txtNomPago.Text = ""
        ' The panel is placed at a fixed position, cleared of previous codes and names, brought in
        ' front of other controls, and focus goes to the document code field.
        PanelTraspaso.Location = New Point(222, 274)
        PanelTraspaso.Visible = True
        PanelTraspaso.BringToFront()
        txtCodDoc.Focus()
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Class
