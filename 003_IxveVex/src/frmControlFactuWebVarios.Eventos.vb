' Handles the events of a form that lists client invoice PDFs. The handlers filter the list by a
' date range and a client range, mark the selected invoices as sent or not sent in the database,
' open an invoice's PDF, and show a mail-account panel and a log dialog. Each filter change ends
' in MostrarDatos, which reloads the grid. Queries share the connection db, which handlers open
' when it is closed and never close. Client codes can be typed, with the name looked up when the
' box loses focus, or picked from the popup grid gridBuscar, whose screen position records which
' button opened it.
Imports System.Data.SqlClient
Imports C1.Win.C1TrueDBGrid
Imports System.IO

Partial Public Class frmControlFactuWebVarios
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets or clears the send date and sending user for each invoice selected in gridDatos, one
    ''' UPDATE per row, then clears the selection and reloads the grid.
    ''' </summary>
    Private Sub btnMarcar_Click(sender As Object, e As EventArgs) Handles btnMarcar.Click
        ' Resume Next shows the error and carries on at the following statement, so one failing
        ' row does not stop the remaining rows from being updated.
        On Error GoTo Err_btnMarcar
        Dim numero As Integer

        ' With no rows selected the confirmation is never asked.
        If gridDatos.SelectedRows.Count = 0 Then Exit Sub
        If MessageBox.Show("¿Está seguro de que desea marcar como " & IIf(rbEnviado.Checked, "enviados", "no enviados") & " los registros seleccionados?", "Welnerio", MessageBoxButtons.YesNo) = DialogResult.Yes Then
            For i = 0 To gridDatos.SelectedRows.Count - 1
                'se hace esto para que marque TODOS los elementos seleccionados, ya que al cambiar los datos, se modifica la disposicion y el campo marcado pasa a ser el primero
                numero = gridDatos.SelectedRows(i)
                ' numero first holds the selected grid row index, then that row's invoice number
                ' from dtdatos; for example, selected row 3 whose Factura is 1052 updates only
                ' FACTURA = 1052 of the current company.
                numero = dtdatos.Rows(numero).Item("Factura")
                Dim query As New SqlCommand()
                query.Connection = db
                query.CommandText = "UPDATE FacturasPDFClientesVarios SET FECHAENVIADO=@ENVIO, GESTORENVIADO=@GESTOR WHERE EMPRESA=@EMPRESA AND FACTURA=@FACTURA"
                query.Parameters.Add("@EMPRESA", SqlDbType.BigInt).Value = CodigoEmpresa
                query.Parameters.Add("@FACTURA", SqlDbType.BigInt).Value = numero
                ' Both values default to NULL, so marking as not sent wipes any earlier send date
                ' and user; the branch below replaces them only when Enviado is checked.
                query.Parameters.Add("@ENVIO", SqlDbType.DateTime).Value = DBNull.Value
                query.Parameters.Add("@GESTOR", SqlDbType.BigInt).Value = DBNull.Value
                If rbEnviado.Checked = True Then
                    query.Parameters("@ENVIO").Value = Now
                    query.Parameters("@GESTOR").Value = CodigoUsuario
                End If

                ' The shared connection is opened on demand and left open for later commands.
                If db.State = ConnectionState.Open Then
                Else : db.Open()
                End If
                query.ExecuteNonQuery()
            Next

            ' The selection is cleared before the reload so that no old row indexes stay selected
            ' in the refreshed grid.
            gridDatos.SelectedRows.Clear()
            MostrarDatos()
        End If
        Exit Sub

Err_btnMarcar:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub
    ''' <summary>
    ''' Clicking the record-selector cell of the header row selects every column and every row of
    ''' split 0. Clicks elsewhere in the selector column or in the data area leave selection to the
    ''' grid.
    ''' </summary>
    Private Sub gridDatos_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridDatos.MouseDown
        Dim ItHits As Integer
        If e.X < gridDatos.Splits(0).RecordSelectorWidth Then
            'Hit was in the record selector column
            'Get the row number:
            If gridDatos.Caption <> "" Then
                ' With a caption shown, Y is halved before being compared with the caption height;
                ' Y = 30 gives 15, a header hit if ColumnCaptionHeight exceeds 15. CInt rounds
                ' halves to even, so Y = 35 gives 18.
                ItHits = CInt(e.Y / 2)
            Else
                ItHits = e.Y
            End If
            If ItHits < gridDatos.Splits(0).ColumnCaptionHeight Then
                'The row is header (column caption) row.
                For i = 0 To gridDatos.Splits(0).DisplayColumns.Count - 1
                    gridDatos.SelectedCols.Add(gridDatos.Columns(i))
                Next

                For i = 0 To gridDatos.Splits(0).Rows.Count - 1
                    gridDatos.SelectedRows.Add(i)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Hands the path in the NombrePDF column of the current row to Process.Start. A blank path
    ''' does nothing, and a path that no longer exists gives a message instead.
    ''' </summary>
    Private Sub gridDatos_ButtonClick(sender As Object, e As ColEventArgs) Handles gridDatos.ButtonClick
        On Error GoTo L_ERROR
        If gridDatos.Columns("NombrePDF").Text.ToString.Trim = "" Then Exit Sub

        If File.Exists(gridDatos.Columns("NombrePDF").Text.ToString) Then
            Process.Start(gridDatos.Columns("NombrePDF").Text.ToString)
        Else : MessageBox.Show("No se encontró la factura en esa ubicación, tal vez fue eliminada o movida", "Welnerio")
        End If
        Exit Sub
L_ERROR:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub
    ''' <summary>
    ''' Closes the mail panel without saving what was typed in it.
    ''' </summary>
    Private Sub btnCancelMAIL_Click(sender As Object, e As EventArgs) Handles btnCancelMAIL.Click
        PanelCuentaCorreo.Visible = False
    End Sub
    Private Sub ConfigurarModo2_Click(sender As Object, e As EventArgs) Handles ConfigurarModo2.Click

        ' Centres the panel on the form's outer size; a form 1000 wide and a panel 400 wide put
        ' its left edge at 300. The same click hides the panel if it is already showing.
        PanelCuentaCorreo.Location = New Point(Me.Width / 2 - PanelCuentaCorreo.Width / 2, Me.Height / 2 - PanelCuentaCorreo.Height / 2)
        PanelCuentaCorreo.BringToFront()
        PanelCuentaCorreo.Visible = Not PanelCuentaCorreo.Visible
    End Sub
    ''' <summary>
    ''' The panel is hidden only after saving, so if GuardarDatosEmail throws, the panel stays open
    ''' with the input and the error is shown.
    ''' </summary>
    Private Sub btnOKMail_Click(sender As Object, e As EventArgs) Handles btnOKMail.Click
        Try

            GuardarDatosEmail()
            PanelCuentaCorreo.Visible = False

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub btnLog_Click(sender As Object, e As EventArgs) Handles btnLog.Click
        Try
            ' Shows the log form modally through its default instance, so this handler waits until
            ' it closes.
            frmVisuLog.ShowDialog()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Enter jumps to the end-date box. A slash always passes; any other key passes only if
    ''' compruebaNumero does not return 0.
    ''' </summary>
    Private Sub txtFechaDesde_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtFechaDesde.KeyPress
        Try

            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtFechaHasta.Focus()
                Exit Sub
            End If
            If e.KeyChar = "/" Then Exit Sub

            If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
    ''' <summary>
    ''' Mirrors the start-date filter, but Enter returns to the start-date box, so Enter toggles
    ''' focus between the two date boxes.
    ''' </summary>
    Private Sub txtFechaHasta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtFechaHasta.KeyPress
        Try

            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtFechaDesde.Focus()
                Exit Sub
            End If
            If e.KeyChar = "/" Then Exit Sub

            If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' An empty box is left alone and does not reload the grid.
    ''' </summary>
    Private Sub txtFechaDesde_LostFocus(sender As Object, e As EventArgs) Handles txtFechaDesde.LostFocus
        Try

            If txtFechaDesde.Text = "" Then Exit Sub
            ' A valid entry is rewritten as dd/MM/yyyy, so a one-digit day or month gains a
            ' leading zero, and copied into the picker before the reload. An invalid one shows a
            ' message, refocuses the box and skips the reload. IsDate and Date.Parse follow the
            ' current culture.
            If IsDate(txtFechaDesde.Text) Then
                Dim fecha As Date = Date.Parse(txtFechaDesde.Text)
                txtFechaDesde.Text = Format(fecha, "dd/MM/yyyy")
                dtpFechaDesde.Value = fecha
            Else : MessageBox.Show("Introduzca una fecha válida", "Welnerio") : txtFechaDesde.Focus() : Exit Sub
            End If

            MostrarDatos()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Same validation and reload as the start date, for the end-date box and picker.
    ''' </summary>
    Private Sub txtFechaHasta_LostFocus(sender As Object, e As EventArgs) Handles txtFechaHasta.LostFocus
        Try

            If txtFechaHasta.Text = "" Then Exit Sub

            If IsDate(txtFechaHasta.Text) Then
                Dim fecha As Date = Date.Parse(txtFechaHasta.Text)
                txtFechaHasta.Text = Format(fecha, "dd/MM/yyyy")
                dtpFechaHasta.Value = fecha
            Else : MessageBox.Show("Introduzca una fecha válida", "Welnerio") : txtFechaHasta.Focus() : Exit Sub
            End If

            MostrarDatos()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Copies the picked date into the text box as dd/MM/yyyy and reloads, so text and picker stay
    ''' in step in both directions.
    ''' </summary>
    Private Sub dtpFechaDesde_CloseUp(sender As Object, e As EventArgs) Handles dtpFechaDesde.CloseUp
        Try

            txtFechaDesde.Text = Format(Date.Parse(dtpFechaDesde.Value), "dd/MM/yyyy")
            MostrarDatos()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub dtpFechaHasta_CloseUp(sender As Object, e As EventArgs) Handles dtpFechaHasta.CloseUp
        Try

            txtFechaHasta.Text = Format(Date.Parse(dtpFechaHasta.Value), "dd/MM/yyyy")
            MostrarDatos()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub txtDesdeCliente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDesdeCliente.KeyPress
        Try

            ' Enter moves to the other client box. Otherwise only the digits 0-9 (codes 48-57) and
            ' Backspace (8) are accepted.
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtHastaCliente.Focus()
            Else : If Asc(e.KeyChar) <> 8 AndAlso (Asc(e.KeyChar) < 48 OrElse Asc(e.KeyChar) > 57) Then
                    e.Handled = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Same digit filter as the start-client box; Enter returns focus to it.
    ''' </summary>
    Private Sub txtHastaCliente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtHastaCliente.KeyPress
        Try

            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtDesdeCliente.Focus()
            Else
                If Asc(e.KeyChar) <> 8 AndAlso (Asc(e.KeyChar) < 48 OrElse Asc(e.KeyChar) > 57) Then
                    e.Handled = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Looks up the typed code's client name within CodigoEmpresa. Convert.ToString turns both a
    ''' missing row and a NULL name into an empty string, so an unknown code clears both the code
    ''' and name boxes. The grid reloads in every case unless an exception occurs.
    ''' </summary>
    Private Sub txtDesdeCliente_LostFocus(sender As Object, e As EventArgs) Handles txtDesdeCliente.LostFocus
        Try

            If txtDesdeCliente.Text = "" Then
                txtNomDesdeCliente.Text = ""
            Else
                Dim miSql As New SqlCommand("SELECT [cli-raz] AS NOMBRE FROM TablaClientes WHERE  [cli-emp]=@EMPRESA AND [cli-cli]=@CODABONADO", db)
                miSql.Parameters.Add("@EMPRESA", SqlDbType.BigInt).Value = CodigoEmpresa
                ' Int32.Parse throws for text that is not a valid Int32, such as pasted letters or
                ' a value above Int32.MaxValue; the Catch shows the message and skips the reload.
                miSql.Parameters.Add("@CODABONADO", SqlDbType.BigInt).Value = Int32.Parse(txtDesdeCliente.Text)
                Dim resultado As String
                If db.State = ConnectionState.Open Then
                Else : db.Open()
                End If
                resultado = Convert.ToString(miSql.ExecuteScalar)
                If resultado.Trim = "" Then
                    txtDesdeCliente.Text = ""
                    txtNomDesdeCliente.Text = ""
                Else
                    txtNomDesdeCliente.Text = resultado
                End If
            End If
            MostrarDatos()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Same lookup, clearing and reload for the end-client code and its name box.
    ''' </summary>
    Private Sub txtHastaCliente_LostFocus(sender As Object, e As EventArgs) Handles txtHastaCliente.LostFocus
        Try

            If txtHastaCliente.Text = "" Then
                txtNomHastaCliente.Text = ""
            Else
                Dim miSql As New SqlCommand("SELECT [cli-raz] AS NOMBRE FROM TablaClientes WHERE [cli-emp]=@EMPRESA AND [cli-cli]=@CODABONADO", db)
                miSql.Parameters.Add("@EMPRESA", SqlDbType.BigInt).Value = CodigoEmpresa
                miSql.Parameters.Add("@CODABONADO", SqlDbType.BigInt).Value = Int32.Parse(txtHastaCliente.Text)
                Dim resultado As String
                If db.State = ConnectionState.Open Then
                Else : db.Open()
                End If
                resultado = Convert.ToString(miSql.ExecuteScalar)
                If resultado.Trim = "" Then
                    txtHastaCliente.Text = ""
                    txtNomHastaCliente.Text = ""
                Else
                    txtNomHastaCliente.Text = resultado
                End If
            End If
            MostrarDatos()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Handles all six client search buttons. Characters 16 to 21 of the button name, after the
    ''' 16-character prefix btnBuscarCliente, give Desde1 to Hasta3, mapped to 1 to 6. Buttons 1 and
    ''' 4 list all company clients by code and 3 and 6 by name. Buttons 2 and 5 list by name,
    ''' filtered to names containing the matching name box's text, or unfiltered when that box is
    ''' blank.
    ''' </summary>
    Private Sub btnBuscarClienteDesde1_Click(sender As Object, e As EventArgs) Handles btnBuscarClienteDesde1.Click, btnBuscarClienteDesde2.Click, btnBuscarClienteDesde3.Click, btnBuscarClienteHasta1.Click, btnBuscarClienteHasta2.Click, btnBuscarClienteHasta3.Click

        Dim cual As Integer = -1
        Select Case CType(sender, Button).Name.Substring(16, 6)
            Case "Desde1"
                cual = 1
            Case "Desde2"
                cual = 2
            Case "Desde3"
                cual = 3
            Case "Hasta1"
                cual = 4
            Case "Hasta2"
                cual = 5
            Case "Hasta3"
                cual = 6
        End Select

        Dim query As String = ""
        Select Case cual
            Case 1, 4
                query = "SELECT [cli-cli] as CodAbonado, [cli-raz] as NombreAbonado from TablaClientes where [cli-emp]=@empresa order by [cli-cli]"
            Case 2
                query = "SELECT [cli-cli] as CodAbonado, [cli-raz] as NombreAbonado from TablaClientes where [cli-emp]=@empresa " & IIf(txtNomDesdeCliente.Text.Trim <> "", " and [cli-raz] like '%' + @NOMBRE + '%'", "") & " order by [cli-raz]"
            Case 3, 6
                query = "SELECT [cli-cli] as CodAbonado, [cli-raz] as NombreAbonado from TablaClientes where [cli-emp]=@empresa order by [cli-raz]"
            Case 5
                query = "SELECT [cli-cli] as CodAbonado, [cli-raz] as NombreAbonado from TablaClientes where [cli-emp]=@empresa " & IIf(txtNomHastaCliente.Text.Trim <> "", " and [cli-raz] like '%' + @NOMBRE + '%'", "") & " order by [cli-raz]"
        End Select

        Dim oSQL As New SqlCommand(query, db)
        oSQL.Parameters.Add("@EMPRESA", SqlDbType.BigInt).Value = CodigoEmpresa
        Select Case cual
            Case 2
                ' @NOMBRE is added for 2 and 5 even when the name box is blank; the query text
                ' then has no placeholder and the value goes unused.
                oSQL.Parameters.Add("@NOMBRE", SqlDbType.NVarChar).Value = txtNomDesdeCliente.Text
            Case 5
                oSQL.Parameters.Add("@NOMBRE", SqlDbType.NVarChar).Value = txtNomHastaCliente.Text
        End Select
        Dim da As New SqlDataAdapter(oSQL)
        dtBusqueda = New DataTable()
        da.Fill(dtBusqueda)

        ' The popup's position marks its opener: Y 197 for the start-client row, 223 for the
        ' end-client row, and X 270, 271 or 272 for the first, second or third button. Clicking
        ' the same button while its popup shows hides it, after the query above has already run.
        ' Another button moves and rebinds it.
        Select Case cual
            Case 1
                If gridBuscar.Visible And gridBuscar.Location = New Point(270, 197) Then gridBuscar.Visible = False : Exit Sub
                gridBuscar.Location = New Point(270, 197)
                gridBuscar.SetDataBinding(dtBusqueda, "", True)
                gridBuscar.Visible = True
                gridBuscar.BringToFront()
            Case 2
                If gridBuscar.Visible And gridBuscar.Location = New Point(271, 197) Then gridBuscar.Visible = False : Exit Sub
                gridBuscar.Location = New Point(271, 197)
                gridBuscar.SetDataBinding(dtBusqueda, "", True)
                gridBuscar.Visible = True
                gridBuscar.BringToFront()
            Case 3
                If gridBuscar.Visible And gridBuscar.Location = New Point(272, 197) Then gridBuscar.Visible = False : Exit Sub
                gridBuscar.Location = New Point(272, 197)
                gridBuscar.SetDataBinding(dtBusqueda, "", True)
                gridBuscar.Visible = True
                gridBuscar.BringToFront()
            Case 4
                If gridBuscar.Visible And gridBuscar.Location = New Point(270, 223) Then gridBuscar.Visible = False : Exit Sub
                gridBuscar.Location = New Point(270, 223)
                gridBuscar.SetDataBinding(dtBusqueda, "", True)
                gridBuscar.Visible = True
                gridBuscar.BringToFront()
            Case 5
                If gridBuscar.Visible And gridBuscar.Location = New Point(271, 223) Then gridBuscar.Visible = False : Exit Sub
                gridBuscar.Location = New Point(271, 223)
                gridBuscar.SetDataBinding(dtBusqueda, "", True)
                gridBuscar.Visible = True
                gridBuscar.BringToFront()
            Case 6
                If gridBuscar.Visible And gridBuscar.Location = New Point(272, 223) Then gridBuscar.Visible = False : Exit Sub
                gridBuscar.Location = New Point(272, 223)
                gridBuscar.SetDataBinding(dtBusqueda, "", True)
                gridBuscar.Visible = True
                gridBuscar.BringToFront()
        End Select
    End Sub
    ''' <summary>
    ''' The popup's Y position decides which code and name boxes receive columns 0 and 1 of the
    ''' current row. Any other Y copies nothing, yet the popup is still hidden and the grid
    ''' reloaded.
    ''' </summary>
    Private Sub gridBuscar_DoubleClick(sender As Object, e As EventArgs) Handles gridBuscar.DoubleClick
        Try

            Select Case gridBuscar.Location.Y
                Case 197
                    txtDesdeCliente.Text = gridBuscar.Columns(0).Text
                    txtNomDesdeCliente.Text = gridBuscar.Columns(1).Text
                Case 223
                    txtHastaCliente.Text = gridBuscar.Columns(0).Text
                    txtNomHastaCliente.Text = gridBuscar.Columns(1).Text
            End Select
            gridBuscar.Visible = False
            MostrarDatos()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
End Class
