' Handlers for a form that lists invoices with PDF files, filtered by a date range and a client
' code range, and lets the user mark selected invoices as sent or not sent, open an invoice's PDF
' and pick clients from a popup search grid. Every accepted change to a date or client filter ends
' by calling MostrarDatos. The shared db connection is opened on demand and left open, and
' CodigoEmpresa scopes every query. gridBuscar's on-screen position records which search button
' opened it, and its double-click handler reads that position back to decide which boxes to fill.
Imports System.Data.SqlClient
Imports C1.Win.C1TrueDBGrid


Partial Public Class frmControlFactuTelsaNorVarios
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each selected grid row, reads the invoice number and sets or clears its sent date and
    ''' sender in FacturasPDFClientesVarios, scoped by CodigoEmpresa. It asks for confirmation first
    ''' and returns at once when nothing is selected.
    ''' </summary>
    Private Sub btnMarcar_Click(sender As Object, e As EventArgs) Handles btnMarcar.Click
        ' On any error, e0 shows the message and Resume Next continues with the statement after
        ' the failing one, so one failed update does not stop the remaining rows.
        On Error GoTo e0

        If gridDatos.SelectedRows.Count = 0 Then
            Exit Sub
        End If

        ' The radio button picks the wording: Checked gives "enviados", otherwise "no enviados".
        ' Any answer but Yes cancels without touching the data.
        If MessageBox.Show("¿Está seguro de que desea marcar como " & IIf(rbEnviado.Checked, "enviados", "no enviados") & " los registros seleccionados?", "Welnerio", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
            Exit Sub
        End If

        Dim zz As Integer

        For zz = 0 To gridDatos.SelectedRows.Count - 1
            ' SelectedRows holds grid row indexes, used here directly as indexes into dtdatos, so
            ' the grid's row order must match the table's.
            Dim numfac As Long = dtdatos.Rows(gridDatos.SelectedRows(zz))("Factura")

            Dim consulta As New SqlClient.SqlCommand
            consulta.Connection = db
            consulta.CommandText = "UPDATE FacturasPDFClientesVarios SET FECHAENVIADO=@ENVIO, GESTORENVIADO=@GESTOR WHERE EMPRESA=@EMPRESA AND FACTURA=@FACTURA"
            consulta.Parameters.Add("@EMPRESA", SqlDbType.BigInt).Value = CodigoEmpresa
            consulta.Parameters.Add("@FACTURA", SqlDbType.BigInt).Value = numfac

            ' Both values start as DBNull, so the "not sent" choice writes NULL to the date and
            ' the user, clearing an earlier mark.
            consulta.Parameters.Add("@ENVIO", SqlDbType.Date).Value = DBNull.Value
            consulta.Parameters.Add("@GESTOR", SqlDbType.BigInt).Value = DBNull.Value

            If rbEnviado.Checked = True Then
                ' Marking as sent stamps the current local date and CodigoUsuario.
                consulta.Parameters("@ENVIO").Value = Now
                consulta.Parameters("@GESTOR").Value = CodigoUsuario
            End If

            ' The connection is opened only when needed and stays open afterwards for the other
            ' handlers that share db.
            If db.State <> ConnectionState.Open Then
                db.Open()
            End If

            consulta.ExecuteNonQuery()

        Next

        ' The selection is cleared before reloading so it does not carry over to the reloaded
        ' rows.
        gridDatos.SelectedRows.Clear()
        MostrarDatos()

        Exit Sub
e0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' A click in the record selector strip, inside the column header band, selects every column
    ''' and every row. Clicks to the right of the strip are ignored.
    ''' </summary>
    Private Sub gridDatos_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridDatos.MouseDown
        Dim row As Integer
        Dim i As Integer

        If e.X >= gridDatos.Splits(0).RecordSelectorWidth Then
            Exit Sub
        End If

        If gridDatos.Caption <> "" Then
            ' With a caption shown, the Y offset is halved before comparing it with the header
            ' height. For example, with a header height of 17, a click at Y=30 gives 15, which is
            ' below 17, so everything is selected. Without a caption, Y is compared as is.
            row = CInt(e.Y / 2)
        Else
            row = e.Y
        End If

        If row < gridDatos.Splits(0).ColumnCaptionHeight Then
            For i = 0 To gridDatos.Splits(0).DisplayColumns.Count - 1
                gridDatos.SelectedCols.Add(gridDatos.Columns(i))
            Next

            For i = 0 To gridDatos.Splits(0).Rows.Count - 1
                gridDatos.SelectedRows.Add(i)
            Next

            Exit Sub

        End If

    End Sub

    ''' <summary>
    ''' Opens the path in the current row's NombrePDF cell with whatever program the shell
    ''' associates with the file. A blank path is ignored, and a missing file only produces a
    ''' message.
    ''' </summary>
    Private Sub gridDatos_ButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles gridDatos.ButtonClick
        On Error GoTo e0

        If gridDatos.Columns("NombrePDF").Text.ToString.Trim = "" Then
            Exit Sub
        End If

        ' Process.Start is reached only for an existing file, so a stale path never reaches the
        ' shell.
        If System.IO.File.Exists(gridDatos.Columns("NombrePDF").Text.ToString) Then
            System.Diagnostics.Process.Start(gridDatos.Columns("NombrePDF").Text.ToString)
        Else
            MessageBox.Show("No se encontró la factura en esa ubicación, tal vez fue eliminada o movida", "Welnerio")
        End If

        Exit Sub
e0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub btnCancelMAIL_Click(sender As Object, e As EventArgs) Handles btnCancelMAIL.Click
        PanelCuentaCorreo.Visible = False
    End Sub

    Private Sub ConfigurarModo2_Click(sender As Object, e As EventArgs) Handles ConfigurarModo2.Click
        ' The panel is re-centred on the form's current size on every click, before its visibility
        ' is toggled, so the same menu item both opens and closes it.
        PanelCuentaCorreo.Location = New Point((Me.Width / 2) - (PanelCuentaCorreo.Width / 2), (Me.Height / 2) - (PanelCuentaCorreo.Height / 2))
        PanelCuentaCorreo.BringToFront()
        If PanelCuentaCorreo.Visible = True Then
            PanelCuentaCorreo.Visible = False
        Else
            PanelCuentaCorreo.Visible = True
        End If
    End Sub

    Private Sub btnOKMail_Click(sender As Object, e As EventArgs) Handles btnOKMail.Click
        Try
            ' If GuardarDatosEmail throws, the panel stays open so the user can correct the data
            ' and retry.
            GuardarDatosEmail()
            PanelCuentaCorreo.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub btnLog_Click(sender As Object, e As EventArgs) Handles btnLog.Click
        Try
            frmVisuLog.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtFechaDesde_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtFechaDesde.KeyPress
        Try
            ' Enter (13) is swallowed and moves focus to the end date. A slash passes through so
            ' dates can be typed, and any other key is rejected when compruebaNumero returns 0.
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtFechaHasta.Focus()
            Else
                If e.KeyChar = "/" Then Exit Sub
                If compruebaNumero(Asc(e.KeyChar)) = 0 Then
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtFechaHasta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtFechaHasta.KeyPress
        Try
            ' Enter here jumps back to the start date, so Enter cycles between the two date boxes.
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtFechaDesde.Focus()
            Else
                If e.KeyChar = "/" Then Exit Sub
                If compruebaNumero(Asc(e.KeyChar)) = 0 Then
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Empty text leaves the filter as it is, without reloading. A parseable date is rewritten as
    ''' dd/MM/yyyy and copied to the picker before reloading. Anything else shows a message, keeps
    ''' focus here and skips the reload.
    ''' </summary>
    Private Sub txtFechaDesde_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaDesde.LostFocus
        Try
            If txtFechaDesde.Text = "" Then Exit Sub
            If IsDate(txtFechaDesde.Text) Then
                ' IsDate and DateTime.Parse both follow the current culture, so which of day or
                ' month comes first in accepted input depends on the machine settings.
                Me.txtFechaDesde.Text = Format(DateTime.Parse(txtFechaDesde.Text), "dd/MM/yyyy")
                Me.dtpFechaDesde.Value = DateTime.Parse(txtFechaDesde.Text)
            Else
                MessageBox.Show("Introduzca una fecha válida", "Welnerio")
                txtFechaDesde.Focus()
                Exit Sub
            End If
            MostrarDatos()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same rules as the start date box, applied to the end date text and its picker.
    ''' </summary>
    Private Sub txtFechaHasta_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaHasta.LostFocus
        Try
            If txtFechaHasta.Text = "" Then Exit Sub
            If IsDate(txtFechaHasta.Text) Then
                Me.txtFechaHasta.Text = Format(DateTime.Parse(txtFechaHasta.Text), "dd/MM/yyyy")
                Me.dtpFechaHasta.Value = DateTime.Parse(txtFechaHasta.Text)
            Else
                MessageBox.Show("Introduzca una fecha válida", "Welnerio")
                txtFechaHasta.Focus()
                Exit Sub
            End If
            MostrarDatos()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub dtpFechaDesde_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaDesde.CloseUp
        Try
            ' The picker's value is copied into the text box in the same dd/MM/yyyy form the text
            ' box handlers write, then the data is reloaded.
            Me.txtFechaDesde.Text = Format(DateTime.Parse(dtpFechaDesde.Value), "dd/MM/yyyy")
            MostrarDatos()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub dtpFechaHasta_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaHasta.CloseUp
        Try
            ' Mirrors the start picker, keeping the end date text box in step with its picker.
            Me.txtFechaHasta.Text = Format(DateTime.Parse(dtpFechaHasta.Value), "dd/MM/yyyy")
            MostrarDatos()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtDesdeCliente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDesdeCliente.KeyPress
        Try
            ' Enter moves focus to the upper client code box instead of being typed.
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtHastaCliente.Focus()
            Else
                ' Only the digits 0-9 (48 to 57) and Backspace (8) get through. Every other
                ' character is dropped.
                If Asc(e.KeyChar) <> 8 AndAlso (Asc(e.KeyChar) < 48 OrElse Asc(e.KeyChar) > 57) Then
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtHastaCliente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtHastaCliente.KeyPress
        Try
            ' Enter returns to the lower bound box. The key filter is the same
            ' digits-plus-Backspace rule used for the lower bound.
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
    ''' Checks the typed client code against TablaClientes for CodigoEmpresa and shows the client's
    ''' name. The grid is reloaded on every path that does not throw.
    ''' </summary>
    Private Sub txtDesdeCliente_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDesdeCliente.LostFocus
        Try
            Dim sql As SqlCommand
            Dim rs As Object
            If txtDesdeCliente.Text = "" Then
                txtNomDesdeCliente.Text = ""
            Else
                sql = New SqlCommand("SELECT [cli-raz] AS NOMBRE FROM TablaClientes WHERE  [cli-emp]=@EMPRESA AND [cli-cli]=@CODABONADO", db)
                sql.Parameters.Add("@EMPRESA", SqlDbType.BigInt).Value = CodigoEmpresa
                ' Integer.Parse throws on a code too large for Int32. The Catch then shows the
                ' message and the reload is skipped.
                sql.Parameters.Add("@CODABONADO", SqlDbType.BigInt).Value = Integer.Parse(txtDesdeCliente.Text)
                If db.State <> ConnectionState.Open Then db.Open()
                rs = sql.ExecuteScalar
                ' ExecuteScalar returns Nothing when no client matches, and a NULL name comes back
                ' as DBNull, whose ToString is empty, so both cases end up as "".
                Dim nombre As String = If(rs Is Nothing, "", rs.ToString)
                ' An unknown or nameless code is erased rather than kept, so the box never holds a
                ' code that has no name beside it.
                If nombre.Trim = "" Then
                    txtDesdeCliente.Text = ""
                    txtNomDesdeCliente.Text = ""
                Else
                    txtNomDesdeCliente.Text = nombre
                End If
            End If
            MostrarDatos()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Same lookup as the lower bound, applied to the upper bound code and name boxes.
    ''' </summary>
    Private Sub txtHastaCliente_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHastaCliente.LostFocus
        Try
            Dim sql As SqlCommand
            Dim rs As Object
            If txtHastaCliente.Text = "" Then
                txtNomHastaCliente.Text = ""
            Else
                sql = New SqlCommand("SELECT [cli-raz] AS NOMBRE FROM TablaClientes WHERE [cli-emp]=@EMPRESA AND [cli-cli]=@CODABONADO", db)
                sql.Parameters.Add("@EMPRESA", SqlDbType.BigInt).Value = CodigoEmpresa
                sql.Parameters.Add("@CODABONADO", SqlDbType.BigInt).Value = Integer.Parse(txtHastaCliente.Text)
                If db.State <> ConnectionState.Open Then db.Open()
                rs = sql.ExecuteScalar
                Dim nombre As String = If(rs Is Nothing, "", rs.ToString)
                If nombre.Trim = "" Then
                    txtHastaCliente.Text = ""
                    txtNomHastaCliente.Text = ""
                Else
                    txtNomHastaCliente.Text = nombre
                End If
            End If
            MostrarDatos()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves six search buttons. The suffix of the clicked button's name picks the
    ''' query and the point where gridBuscar is shown.
    ''' </summary>
    Private Sub btnBuscarClienteDesde1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBuscarClienteDesde1.Click, btnBuscarClienteDesde2.Click, btnBuscarClienteDesde3.Click, btnBuscarClienteHasta1.Click, btnBuscarClienteHasta2.Click, btnBuscarClienteHasta3.Click

        Dim indice As Integer = -1
        ' "btnBuscarCliente" is 16 characters, so Substring(16, 6) yields the suffix. For example,
        ' btnBuscarClienteHasta2 gives "Hasta2", which maps to 5. A name shorter than 22
        ' characters would make Substring throw.
        Select Case CType(sender, Button).Name.Substring(16, 6)
            Case "Desde1"
                indice = 1
            Case "Desde2"
                indice = 2
            Case "Desde3"
                indice = 3
            Case "Hasta1"
                indice = 4
            Case "Hasta2"
                indice = 5
            Case "Hasta3"
                indice = 6
        End Select

        Dim cadenaSql As String = "" 'esta variable va a contener la consulta SQL
        ' Buttons 1 and 4 list all clients by code, and 3 and 6 list all clients by name. Buttons
        ' 2 and 5 list by name, narrowed to names containing the text in the matching name box
        ' when that text is not blank.
        Select Case indice
            Case 1, 4
                cadenaSql = "SELECT [cli-cli] as CodAbonado, [cli-raz] as NombreAbonado from TablaClientes where [cli-emp]=@empresa order by [cli-cli]"
            Case 2
                cadenaSql = "SELECT [cli-cli] as CodAbonado, [cli-raz] as NombreAbonado from TablaClientes where [cli-emp]=@empresa " & IIf(txtNomDesdeCliente.Text.Trim <> "", " and [cli-raz] like @NOMBRE", "") & " order by [cli-raz]"
            Case 3, 6
                cadenaSql = "SELECT [cli-cli] as CodAbonado, [cli-raz] as NombreAbonado from TablaClientes where [cli-emp]=@empresa order by [cli-raz]"
            Case 5
                cadenaSql = "SELECT [cli-cli] as CodAbonado, [cli-raz] as NombreAbonado from TablaClientes where [cli-emp]=@empresa " & IIf(txtNomHastaCliente.Text.Trim <> "", " and [cli-raz] like @NOMBRE", "") & " order by [cli-raz]"
        End Select

        Dim consulta As New SqlCommand(cadenaSql, db) 'Pasamos a la consulta la cadena con el SQL y la conexión con la base de datos

        consulta.Parameters.Add("@EMPRESA", SqlDbType.BigInt).Value = CodigoEmpresa
        Select Case indice
            Case 2
                ' Wildcards on both sides make a contains match; for example, "ana" becomes
                ' "%ana%".
                consulta.Parameters.AddWithValue("@NOMBRE", "%" & txtNomDesdeCliente.Text & "%")
            Case 5
                consulta.Parameters.AddWithValue("@NOMBRE", "%" & txtNomHastaCliente.Text & "%")
        End Select
        'creamos el DataAdapter con la select que tiene la sentencia SQL y la conexion
        Dim miDataAdapter As New SqlDataAdapter(consulta)
        'creamos una tabla en memoria
        dtBusqueda = New DataTable
        'utilizamos el DataAdapter para llenar el DataTable
        miDataAdapter.Fill(dtBusqueda)

        ' Each button places the grid at its own point. X differs by one pixel between the three
        ' buttons on a row, and Y is 197 for lower bound buttons and 223 for upper bound ones.
        ' Clicking the same button while its grid is shown hides it; any other button moves,
        ' rebinds and shows the grid.
        Select Case indice
            Case 1
                'para ponerse delante del grid
                With Me.gridBuscar
                    If gridBuscar.Visible = True And gridBuscar.Location = New Point(270, 197) Then
                        gridBuscar.Visible = False
                    Else
                        gridBuscar.Location = New Point(270, 197)
                        .SetDataBinding(dtBusqueda, "", True)
                        .Visible = True
                        .BringToFront()
                    End If
                End With
            Case 2
                'para ponerse delante del grid
                With Me.gridBuscar
                    If gridBuscar.Visible = True And gridBuscar.Location = New Point(271, 197) Then
                        gridBuscar.Visible = False
                    Else
                        gridBuscar.Location = New Point(271, 197)
                        .SetDataBinding(dtBusqueda, "", True)
                        .Visible = True
                        .BringToFront()
                    End If
                End With
            Case 3
                'para ponerse delante del grid
                With Me.gridBuscar
                    If gridBuscar.Visible = True And gridBuscar.Location = New Point(272, 197) Then
                        gridBuscar.Visible = False
                    Else
                        gridBuscar.Location = New Point(272, 197)
                        .SetDataBinding(dtBusqueda, "", True)
                        .Visible = True
                        .BringToFront()
                    End If
                End With
            Case 4
                'para ponerse delante del grid
                With Me.gridBuscar
                    If gridBuscar.Visible = True And gridBuscar.Location = New Point(270, 223) Then
                        gridBuscar.Visible = False
                    Else
                        gridBuscar.Location = New Point(270, 223)
                        .SetDataBinding(dtBusqueda, "", True)
                        .Visible = True
                        .BringToFront()
                    End If
                End With
            Case 5
                'para ponerse delante del grid
                With Me.gridBuscar
                    If gridBuscar.Visible = True And gridBuscar.Location = New Point(271, 223) Then
                        gridBuscar.Visible = False
                    Else
                        gridBuscar.Location = New Point(271, 223)
                        .SetDataBinding(dtBusqueda, "", True)
                        .Visible = True
                        .BringToFront()
                    End If
                End With
            Case 6
                'para ponerse delante del grid
                With Me.gridBuscar
                    If gridBuscar.Visible = True And gridBuscar.Location = New Point(272, 223) Then
                        gridBuscar.Visible = False
                    Else
                        gridBuscar.Location = New Point(272, 223)
                        .SetDataBinding(dtBusqueda, "", True)
                        .Visible = True
                        .BringToFront()
                    End If
                End With

        End Select
    End Sub


    ''' <summary>
    ''' Double-clicking a result copies the code and name from the current row into the boxes
    ''' selected by the grid's Y position, then hides the grid and reloads. Columns 0 and 1 are the
    ''' code and name from the search query.
    ''' </summary>
    Private Sub gridBuscar_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridBuscar.DoubleClick
        Try
            'Se pasa el cliente seleccionado al txt desde el que se abrió la búsqueda
            Dim valor As Integer
            valor = gridBuscar.Location.Y
            ' A Y other than 197 or 223 fills nothing, but the grid is still hidden and the data
            ' reloaded.
            Select Case valor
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
