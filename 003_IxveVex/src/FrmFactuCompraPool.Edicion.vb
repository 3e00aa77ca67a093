' Switches the purchase invoice form between its locked browse state and editing, and deletes the
' invoice on screen. Bloquear sets the browse state: navigation and record buttons are enabled,
' Guardar and Cancelar are disabled, and the data fields are read-only. Modificar_Click sets Alta
' to False and unlocks the form through Desbloquear. Cancelar_Click redisplays or blanks the form
' and then locks it again. Eliminar_Click deletes the invoice over the shared connection db,
' reloads the navigation table dtMover and keeps the index iMover inside its range. Every handler
' catches its exceptions and shows them in a message box.
Imports System.Data.SqlClient

Partial Public Class FrmFactuCompraPool
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Hides the search grid and disables the concept grid. Importar and the series and invoice
    ''' number buttons stay usable while browsing, but the payment, receipt and option controls do
    ''' not.
    ''' </summary>
    Private Sub Bloquear()
        Try
            If GridBuscar.Visible = True Then GridBuscar.Visible = False
            GridConceptos.Enabled = False
            Primero.Enabled = True
            Anterior.Enabled = True
            Siguiente.Enabled = True
            Ultimo.Enabled = True
            Nuevo.Enabled = True
            Modificar.Enabled = True
            Eliminar.Enabled = True
            Imprimir.Enabled = True
            Salir.Enabled = True
            Guardar.Enabled = False
            Cancelar.Enabled = False

            Importar.Enabled = True

            ComboTipo.Enabled = False
            TxtFechaFac.ReadOnly = True
            DTPFechaFac.Enabled = False
            TxtDesde.ReadOnly = True
            DTPDesde.Enabled = False
            TxtHasta.ReadOnly = True
            DTPHasta.Enabled = False
            TxtPerAño.ReadOnly = True
            TxtPerMes.ReadOnly = True
            ComboTipoFac.Enabled = False
            txtBase1.ReadOnly = True
            txtIVA1.ReadOnly = True
            txtImporteIVA1.ReadOnly = True
            txtImporte1.ReadOnly = True
            chkISP1.Enabled = False
            txtBase2.ReadOnly = True
            txtIVA2.ReadOnly = True
            txtImporteIVA2.ReadOnly = True
            txtImporte2.ReadOnly = True
            chkISP2.Enabled = False
            txtBase3.ReadOnly = True
            txtIVA3.ReadOnly = True
            txtImporteIVA3.ReadOnly = True
            txtImporte3.ReadOnly = True
            chkISP3.Enabled = False
            txtTotalFactura.ReadOnly = True
            TxtProceso.ReadOnly = True
            TxtCodPago.ReadOnly = True
            TxtNomPago.ReadOnly = True
            txtPaisIBAN.ReadOnly = True
            txtDcIBAN.ReadOnly = True
            TxtCuenta1.ReadOnly = True
            TxtCuenta2.ReadOnly = True
            TxtCuenta3.ReadOnly = True
            TxtCuenta4.ReadOnly = True
            TxtRecibo.ReadOnly = True
            TxtVto.ReadOnly = True
            DTPVto.Enabled = False

            txtPaisIBAN.ReadOnly = True
            txtDcIBAN.ReadOnly = True

            ' BtnSerie and BtnNumFac are enabled here while BtnCodPago, BtnNomPago1, BtnNomPago2
            ' and BtnRecibo are disabled, which is the reverse pattern of the other buttons in
            ' this block.
            BtnSerie.Enabled = True
            BtnNumFac.Enabled = True
            BtnCodPago.Enabled = False
            BtnNomPago1.Enabled = False
            BtnNomPago2.Enabled = False
            BtnRecibo.Enabled = False
            rbAbonos.Enabled = False
            rbCargo.Enabled = False
            rbElectrica.Enabled = False
            rbFoto.Enabled = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Does nothing when no records are loaded. Otherwise it sets Alta to False before unlocking
    ''' the fields.
    ''' </summary>
    Private Sub Modificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Modificar.Click
        Try
            If dtMover.Rows.Count = 0 Then Exit Sub
            Alta = False
            Desbloquear()
            ' Focuses the supplier code box with its whole text selected, so typing replaces the
            ' current code.
            TxtCodProv.Focus()
            TxtCodProv.SelectionStart = 0
            TxtCodProv.SelectionLength = Len(TxtCodProv.Text)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub Eliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Eliminar.Click
        Try
            ' The delete key is read from the text boxes on screen, so those boxes must show the
            ' record being deleted.
            If dtMover.Rows.Count = 0 Then Exit Sub
            If MessageBox.Show("¿Desea eliminar el Registro seleccionado?", "Welnerio", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                ' Lines are deleted before the header row, both matched on company, supplier,
                ' series and invoice number. The two deletes share one transaction, so if the
                ' second one fails, the line delete is rolled back and only the error message is
                ' shown.
                Dim Tran As SqlTransaction = db.BeginTransaction()
                Try
                Cmd = New SqlCommand("DELETE FROM PoolComprasFacturasLineas WHERE EMPRESA=@Empresa and Proveedor=@Proveedor and Serie=@Serie and NumeroFActura=@NumeroFactura", db, Tran)
                Cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                ' Integer.Parse throws on a supplier code that is empty or not a number. That
                ' exception also reaches the rollback, before any row has been deleted.
                Cmd.Parameters.Add("@Proveedor", SqlDbType.Int).Value = Integer.Parse(TxtCodProv.Text)
                ' Series and invoice number are trimmed, so surrounding spaces in the boxes do not
                ' stop the rows from matching.
                Cmd.Parameters.Add("@Serie", SqlDbType.NVarChar).Value = TxtSerie.Text.Trim
                Cmd.Parameters.Add("@NumeroFactura", SqlDbType.NVarChar).Value = TxtFactura.Text.Trim
                Cmd.ExecuteNonQuery()

                Cmd = New SqlCommand("DELETE FROM PoolComprasFacturasDatos WHERE EMPRESA=@Empresa and Proveedor=@Proveedor and Serie=@Serie and NumeroFActura=@NumeroFactura", db, Tran)
                Cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                Cmd.Parameters.Add("@Proveedor", SqlDbType.Int).Value = Integer.Parse(TxtCodProv.Text)
                Cmd.Parameters.Add("@Serie", SqlDbType.NVarChar).Value = TxtSerie.Text.Trim
                Cmd.Parameters.Add("@NumeroFactura", SqlDbType.NVarChar).Value = TxtFactura.Text.Trim
                Cmd.ExecuteNonQuery()
                Tran.Commit()
                Catch
                    ' Rethrowing after the rollback sends the original exception to the outer
                    ' Catch, which skips the reload below.
                    Tran.Rollback()
                    Throw
                End Try

                ' Reloads dtMover and keeps iMover in range. For example, if the reloaded table
                ' has 4 rows and iMover was 4, iMover becomes 3, and that record is displayed.
                CargarNavegacion()
                If dtMover.Rows.Count > 0 Then
                    If iMover > dtMover.Rows.Count - 1 Then iMover = dtMover.Rows.Count - 1
                    Mostrardatos()
                Else
                    ' When no records remain, the header fields and concept lines are reset and
                    ' dtDatos is emptied, so nothing from the deleted invoice stays on screen.
                    Inicializar()
                    InicializarConceptos()
                    dtDatos.Rows.Clear()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Discards unsaved edits by redisplaying the record at iMover, or by blanking the form when
    ''' there are none. Bloquear runs after the fields have been refilled, returning the form to
    ''' browse mode.
    ''' </summary>
    Private Sub Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancelar.Click
        Try
            If dtMover.Rows.Count > 0 Then
                Mostrardatos()
            Else
                Inicializar()
                InicializarConceptos()
            End If
            Bloquear()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
End Class
