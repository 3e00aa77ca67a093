' Handles the user events of the invoice control form. Filter inputs (date range, client code
' range and the radio-button filters) check and sync their controls, then call MostrarDatos to
' reload the grid. Action buttons work on the rows selected in gridDatos: marking writes a send
' date and user per invoice, and electronic-invoice generation builds one FacturaE per selected
' invoice and counts those that report success. Client lookup shares a single popup grid,
' gridBuscar, whose screen position records which search opened it, and the double-click handler
' reads that position back. The shared connection db is opened on demand before each command.
Imports System.ComponentModel
Imports SybeVio.XmlNomina
Imports SybeVio.XmlNominaPruebas

Imports System.IO
Imports ClosedXML.Excel
Imports System.Xml.Serialization

Partial Public Class frmControlFactuWeb
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Marks or unmarks every selected invoice as sent, running one UPDATE per row for the current
    ''' company, then reloads the grid.
    ''' </summary>
    Private Sub btnMarcar_Click(sender As Object, e As EventArgs) Handles btnMarcar.Click
        Dim CmdUp As SqlClient.SqlCommand
        Dim Factura As Integer

        ' With Resume Next, a failing row shows its error and the loop goes on with the next
        ' statement, so the other rows are still updated.
        On Error GoTo Err_

        If gridDatos.SelectedRows.Count = 0 Then Exit Sub

        If MessageBox.Show("¿Está seguro de que desea marcar como " & IIf(rbEnviado.Checked, "enviados", "no enviados") & " los registros seleccionados?", "Welnerio", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Exit Sub

        For i As Integer = 0 To gridDatos.SelectedRows.Count - 1
            ' The grid's selected row index is used directly as a row index into dtDatos, so grid
            ' rows and dtDatos rows must stay in the same order.
            Factura = dtDatos.Rows(gridDatos.SelectedRows(i)).Item("Factura")

            CmdUp = New SqlClient.SqlCommand
            CmdUp.Connection = db
            CmdUp.CommandText = "UPDATE FACTURASPDFCLIENTES SET FECHAENVIADO=@ENVIO, GESTORENVIADO=@GESTOR WHERE EMPRESA=@EMPRESA AND FACTURA=@FACTURA"
            CmdUp.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            CmdUp.Parameters.Add("@FACTURA", SqlDbType.Int).Value = Factura
            ' Both values start as NULL, so choosing "no enviado" clears the send date and user
            ' instead of leaving the old ones in place.
            CmdUp.Parameters.Add("@ENVIO", SqlDbType.DateTime).Value = DBNull.Value
            CmdUp.Parameters.Add("@GESTOR", SqlDbType.Int).Value = DBNull.Value
            If rbEnviado.Checked Then
                CmdUp.Parameters("@ENVIO").Value = Now
                CmdUp.Parameters("@GESTOR").Value = CodigoUsuario
            End If

            ' The shared connection may be closed between commands, so its state is checked on
            ' every pass before executing.
            If db.State <> ConnectionState.Open Then db.Open()
            CmdUp.ExecuteNonQuery()
        Next

        ' The selection is cleared before the reload so that old row indexes are not left pointing
        ' at the refreshed data.
        gridDatos.SelectedRows.Clear()

        MostrarDatos()
        Exit Sub

Err_:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub gridDatos_MouseDown(sender As Object, e As MouseEventArgs) Handles gridDatos.MouseDown
        ' A click in the record-selector strip that falls within the column header height selects
        ' all columns and all rows.
        If e.X < gridDatos.Splits(0).RecordSelectorWidth Then
            Dim Y As Integer
            ' With a grid caption shown, Y is halved before the comparison: a click at Y=41
            ' becomes 20 (integer conversion rounds the half), and that value is compared with
            ' ColumnCaptionHeight.
            If gridDatos.Caption <> "" Then
                Y = e.Y / 2
            Else
                Y = e.Y
            End If
            If Y < gridDatos.Splits(0).ColumnCaptionHeight Then
                For m As Integer = 0 To gridDatos.Splits(0).DisplayColumns.Count - 1
                    gridDatos.SelectedCols.Add(gridDatos.Columns(m))
                Next
                For m As Integer = 0 To gridDatos.Splits(0).Rows.Count - 1
                    gridDatos.SelectedRows.Add(m)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' NombrePDF holds a file path. A blank path does nothing, and an existing file is opened with
    ''' the application Windows associates with it.
    ''' </summary>
    Private Sub gridDatos_ButtonClick(sender As Object, e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles gridDatos.ButtonClick
        On Error GoTo Err_

        If gridDatos.Columns("NombrePDF").Text.ToString.Trim = "" Then Exit Sub
        If File.Exists(gridDatos.Columns("NombrePDF").Text.ToString) Then
            Process.Start(gridDatos.Columns("NombrePDF").Text.ToString)
        Else
            MessageBox.Show("No se encontró la factura en esa ubicación, tal vez fue eliminada o movida", "Welnerio")
        End If
        Exit Sub
Err_:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub btnCancelMAIL_Click(sender As Object, e As EventArgs) Handles btnCancelMAIL.Click
        PanelCuentaCorreo.Visible = False
    End Sub
    Private Sub ConfigurarModo2_Click(sender As Object, e As EventArgs) Handles ConfigurarModo2.Click
        ' Centres the panel on the form. For example, a form 800 wide and a panel 300 wide give X
        ' = 400 - 150 = 250. Each click then toggles whether the panel is visible.
        PanelCuentaCorreo.Location = New Point((Me.Width / 2) - (PanelCuentaCorreo.Width / 2), (Me.Height / 2) - (PanelCuentaCorreo.Height / 2))
        PanelCuentaCorreo.BringToFront()
        PanelCuentaCorreo.Visible = Not PanelCuentaCorreo.Visible
    End Sub
    Private Sub EnviarModo2_Click(sender As Object, e As EventArgs)
    End Sub
    Private Sub btnOKMail_Click(sender As Object, e As EventArgs) Handles btnOKMail.Click
        Try
            ' The panel is hidden only if saving succeeds. When it throws, the panel stays open
            ' with its entered values.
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
            ' Enter (13) is swallowed and moves focus to the other date box, so the two boxes
            ' cycle between each other.
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtFechaHasta.Focus()
            End If
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtFechaHasta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtFechaHasta.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtFechaDesde.Focus()
            End If
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtFechaDesde_LostFocus(sender As Object, e As EventArgs) Handles txtFechaDesde.LostFocus
        Try
            ' A blank box is left as it is and does not trigger a reload.
            If txtFechaDesde.Text = "" Then Exit Sub

            ' IsDate and Date.Parse use the current culture. A valid entry is rewritten as
            ' dd/MM/yyyy and copied to the picker so both controls agree.
            If IsDate(txtFechaDesde.Text) Then
                Dim fecha As Date = Date.Parse(txtFechaDesde.Text)
                txtFechaDesde.Text = Format(fecha, "dd/MM/yyyy")
                dtpFechaDesde.Value = fecha
            Else
                MessageBox.Show("Introduzca una fecha válida", "Welnerio")
                txtFechaDesde.Focus()
            End If
            ' This runs after both branches, so even after the invalid-date message the grid is
            ' reloaded with whatever filters are now in place.
            MostrarDatos()
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtFechaHasta_LostFocus(sender As Object, e As EventArgs) Handles txtFechaHasta.LostFocus
        Try
            If txtFechaHasta.Text = "" Then Exit Sub

            ' Same normalisation as the lower bound: parse with the current culture, rewrite as
            ' dd/MM/yyyy and sync the picker.
            If IsDate(txtFechaHasta.Text) Then
                Dim fecha As Date = Date.Parse(txtFechaHasta.Text)
                txtFechaHasta.Text = Format(fecha, "dd/MM/yyyy")
                dtpFechaHasta.Value = fecha
            Else
                MessageBox.Show("Introduzca una fecha válida", "Welnerio")
                txtFechaHasta.Focus()
            End If
            MostrarDatos()
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub dtpFechaDesde_CloseUp(sender As Object, e As EventArgs) Handles dtpFechaDesde.CloseUp
        Try
            ' The picker's Date is converted to text and parsed back before formatting, so the
            ' text box gets the chosen day as dd/MM/yyyy.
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
            ' Enter moves on to the upper-bound client box instead of inserting a character.
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtHastaCliente.Focus()
            Else
                ' Only the digits 0-9 (48-57) and Backspace (8) are accepted. Every other key is
                ' swallowed.
                If Asc(e.KeyChar) <> 8 AndAlso (Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57) Then
                    e.Handled = True
                End If
            End If
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtHastaCliente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtHastaCliente.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtDesdeCliente.Focus()
            Else
                ' Applies the same digits-and-Backspace filter as the lower-bound client box.
                If Asc(e.KeyChar) <> 8 AndAlso (Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57) Then
                    e.Handled = True
                End If
            End If
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    Private Sub txtDesdeCliente_LostFocus(sender As Object, e As EventArgs) Handles txtDesdeCliente.LostFocus
        Try
            If txtDesdeCliente.Text = "" Then
                txtNomDesdeCliente.Text = ""
            Else
                ' ISNULL turns a NULL name into an empty string. When no client matches,
                ' ExecuteScalar returns Nothing, and VB's Trim also yields "" for it, so both
                ' cases clear the code and name boxes.
                Dim Cmd As New SqlClient.SqlCommand("SELECT ISNULL(NOMBREABONADO,'') AS NOMBRE FROM ABONADOS WHERE EMPRESA=@EMPRESA AND CODABONADO=@CODABONADO", db)
                Cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                ' A code too large for Integer makes Parse throw. The catch then shows the
                ' message, and the reload is skipped.
                Cmd.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = Integer.Parse(txtDesdeCliente.Text)
                If db.State <> ConnectionState.Open Then db.Open()
                Dim Nombre As String = Cmd.ExecuteScalar
                If Trim(Nombre) = "" Then
                    txtDesdeCliente.Text = ""
                    txtNomDesdeCliente.Text = ""
                Else
                    txtNomDesdeCliente.Text = Nombre
                End If
            End If
            MostrarDatos()
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtHastaCliente_LostFocus(sender As Object, e As EventArgs) Handles txtHastaCliente.LostFocus
        Try
            If txtHastaCliente.Text = "" Then
                txtNomHastaCliente.Text = ""
            Else
                ' Looks up the upper-bound client name the same way. An unknown code or empty name
                ' clears both boxes before the reload.
                Dim Cmd As New SqlClient.SqlCommand("SELECT ISNULL(NOMBREABONADO,'') AS NOMBRE FROM ABONADOS WHERE EMPRESA=@EMPRESA AND CODABONADO=@CODABONADO", db)
                Cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                Cmd.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = Integer.Parse(txtHastaCliente.Text)
                If db.State <> ConnectionState.Open Then db.Open()
                Dim Nombre As String = Cmd.ExecuteScalar
                If Trim(Nombre) = "" Then
                    txtHastaCliente.Text = ""
                    txtNomHastaCliente.Text = ""
                Else
                    txtNomHastaCliente.Text = Nombre
                End If
            End If
            MostrarDatos()
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' One handler serves all six search buttons and tells them apart by button name.
    ''' </summary>
    Private Sub btnBuscarClienteDesde1_Click(sender As Object, e As EventArgs) Handles btnBuscarClienteDesde1.Click, btnBuscarClienteDesde2.Click, btnBuscarClienteDesde3.Click, btnBuscarClienteHasta1.Click, btnBuscarClienteHasta2.Click, btnBuscarClienteHasta3.Click
        Dim Button As Integer = -1
        Dim Sql As String
        Dim cmAcreedores As SqlClient.SqlCommand
        Dim daAcreedores As SqlClient.SqlDataAdapter

        ' The 16 characters before the offset are the common prefix "btnBuscarCliente", so the
        ' next six ("Desde1" to "Hasta3") pick the case. Renaming a button so it no longer has
        ' that shape leaves Button at -1.
        Select Case DirectCast(sender, Button).Name.Substring(16, 6)
            Case "Desde1"
                Button = 1
            Case "Desde2"
                Button = 2
            Case "Desde3"
                Button = 3
            Case "Hasta1"
                Button = 4
            Case "Hasta2"
                Button = 5
            Case "Hasta3"
                Button = 6
        End Select

        Sql = ""
        Select Case Button
            ' Cases 1 and 4 list every client ordered by code. Cases 3 and 6 list every client
            ' ordered by name.
            Case 1, 4 ' Busqueda por código del cliente Desde, busqueda por código del cliente Hasta
                Sql = "SELECT CodAbonado, NombreAbonado from Abonados where empresa=@empresa order by codabonado"
            Case 2 ' Busqueda por Nombre del cliente Desde 
                ' The LIKE filter is added only when the name box has text. Typing "GAR" sends
                ' "%GAR%", which matches any name containing it.
                Sql = "SELECT CodAbonado, NombreAbonado from Abonados where empresa=@empresa " & IIf(txtNomDesdeCliente.Text.Trim <> "", " and nombreabonado like @NOMBRE", "") & " order by nombreabonado"
            Case 3, 6 ' Busqueda por Nombre del cliente Desde, Busqueda por Nombre del cliente Hasta
                Sql = "SELECT CodAbonado, NombreAbonado from Abonados where empresa=@empresa order by nombreabonado"
            Case 5 ' Busqueda por Nombre del cliente Hasta 
                Sql = "SELECT CodAbonado, NombreAbonado from Abonados where empresa=@empresa " & IIf(txtNomHastaCliente.Text.Trim <> "", " and nombreabonado like @NOMBRE", "") & " order by nombreabonado"
        End Select

        cmAcreedores = New SqlClient.SqlCommand(Sql, db)
        cmAcreedores.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        If Button = 2 Then cmAcreedores.Parameters.Add("@NOMBRE", SqlDbType.NVarChar).Value = "%" & txtNomDesdeCliente.Text & "%"
        If Button = 5 Then cmAcreedores.Parameters.Add("@NOMBRE", SqlDbType.NVarChar).Value = "%" & txtNomHastaCliente.Text & "%"
        daAcreedores = New SqlClient.SqlDataAdapter(cmAcreedores)
        ' dtBusqueda is a form field, so the table bound to the popup is replaced on each search.
        dtBusqueda = New DataTable
        daAcreedores.Fill(dtBusqueda)

        ' The popup's X (270, 271 or 272) tells which search opened it, and Y (197 for the lower
        ' bound, 223 for the upper) tells which pair of boxes it serves. Clicking the same button
        ' while the popup sits at its position hides it; any other button moves and rebinds it.
        Select Case Button
            Case 1 ' búsqueda por código del cliente desde
                If gridBuscar.Visible And gridBuscar.Location = New Point(270, 197) Then
                    gridBuscar.Visible = False
                Else
                    gridBuscar.Location = New Point(270, 197)
                    gridBuscar.SetDataBinding(dtBusqueda, "", True)
                    gridBuscar.Visible = True
                    gridBuscar.BringToFront()
                End If
            Case 2 ' búsqueda por nombre del abonado Desde
                If gridBuscar.Visible And gridBuscar.Location = New Point(271, 197) Then
                    gridBuscar.Visible = False
                Else
                    gridBuscar.Location = New Point(271, 197)
                    gridBuscar.SetDataBinding(dtBusqueda, "", True)
                    gridBuscar.Visible = True
                    gridBuscar.BringToFront()
                End If
            Case 3 ' búsqueda por raz´ Desde
                If gridBuscar.Visible And gridBuscar.Location = New Point(272, 197) Then
                    gridBuscar.Visible = False
                Else
                    gridBuscar.Location = New Point(272, 197)
                    gridBuscar.SetDataBinding(dtBusqueda, "", True)
                    gridBuscar.Visible = True
                    gridBuscar.BringToFront()
                End If
            Case 4 ' búsqueda por código del cliente Hasta
                If gridBuscar.Visible And gridBuscar.Location = New Point(270, 223) Then
                    gridBuscar.Visible = False
                Else
                    gridBuscar.Location = New Point(270, 223)
                    gridBuscar.SetDataBinding(dtBusqueda, "", True)
                    gridBuscar.Visible = True
                    gridBuscar.BringToFront()
                End If
            Case 5 ' búsqueda por nombre del cliente Hasta
                If gridBuscar.Visible And gridBuscar.Location = New Point(271, 223) Then
                    gridBuscar.Visible = False
                Else
                    gridBuscar.Location = New Point(271, 223)
                    gridBuscar.SetDataBinding(dtBusqueda, "", True)
                    gridBuscar.Visible = True
                    gridBuscar.BringToFront()
                End If
            Case 6 ' búsqueda por raz´ Hasta
                If gridBuscar.Visible And gridBuscar.Location = New Point(272, 223) Then
                    gridBuscar.Visible = False
                Else
                    gridBuscar.Location = New Point(272, 223)
                    gridBuscar.SetDataBinding(dtBusqueda, "", True)
                    gridBuscar.Visible = True
                    gridBuscar.BringToFront()
                End If
        End Select
    End Sub
    Private Sub gridBuscar_DoubleClick(sender As Object, e As EventArgs) Handles gridBuscar.DoubleClick
        Try
            ' Only the Y coordinate set by the search handler is read here, so 197 and 223 must
            ' stay matched with the values used there. Column 0 is the code and column 1 is the
            ' name.
            Select Case gridBuscar.Location.Y
                Case 197 'Busqueda abonado desde
                    txtDesdeCliente.Text = gridBuscar.Columns(0).Text
                    txtNomDesdeCliente.Text = gridBuscar.Columns(1).Text
                Case 223 'Busqueda abonado hasta
                    txtHastaCliente.Text = gridBuscar.Columns(0).Text
                    txtNomHastaCliente.Text = gridBuscar.Columns(1).Text
            End Select
            gridBuscar.Visible = False
            MostrarDatos()
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Shared handler for the voltage, e-mail/web and electronic-invoice filters. The XML options
    ''' group is shown only while one of the two electronic-invoice radios is checked. A radio
    ''' switch raises CheckedChanged for both the cleared and the newly checked button, so
    ''' MostrarDatos can run twice.
    ''' </summary>
    Private Sub rbAT_CheckedChanged(sender As Object, e As EventArgs) Handles rbAT.CheckedChanged, rbBT.CheckedChanged, rbTodosTension.CheckedChanged, filtroEmail.CheckedChanged, filtroWeb.CheckedChanged, rbFacturaEMan.CheckedChanged, rbFacturaEAuto.CheckedChanged

        If rbFacturaEMan.Checked OrElse rbFacturaEAuto.Checked Then
            gbXML.Visible = True
        Else
            gbXML.Visible = False
        End If

        MostrarDatos()
    End Sub

    Private Sub btnFacturaE_Click(sender As Object, e As EventArgs) Handles btnFacturaE.Click

        Dim CreadaXMl As Boolean

        On Error GoTo Err_

        If gridDatos.SelectedRows.Count = 0 Then
            MessageBox.Show("No tiene seleccionada ninguna Factura", "Welnerio")
            Exit Sub
        End If

        ' The encoding choice is passed to FacturaE as 1 when UTF-8 is selected and 0 otherwise.
        Dim UTF8 As Integer = 0

        If rbUTF8.Checked Then
            UTF8 = 1
        End If

        Dim FacturasCreadas = 0
        ' The loop counts from 1, so i - 1 is the selected-row index, read from dtDatos in the
        ' same way as in btnMarcar.
        For i As Integer = 1 To gridDatos.SelectedRows.Count
            CreadaXMl = False
            Dim Factura As Integer? = Nothing
            Factura = Me.dtDatos.Rows(gridDatos.SelectedRows(i - 1)).Item("Factura")
            If Factura.HasValue Then
                Dim FacturaE = New FacturaE(Factura.Value, CreadaXMl, UTF8)
            End If

            ' CreadaXMl is declared once, outside the loop, and is reset before each invoice. The count
            ' depends on its value after each FacturaE construction.
            If CreadaXMl Then
                FacturasCreadas += 1
            End If

        Next
        ' For example, if three invoices are selected and two of them report success, the message
        ' reads "2 Factura(s)-E creada(s)".
        MessageBox.Show(FacturasCreadas & " Factura(s)-E creada(s)")

        Exit Sub
' Resume Next lets one failing invoice show its error while the loop goes on with the remaining
' ones.
Err_:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Cancelling clears the typed password so it is not shown the next time the panel opens.
    ''' </summary>
    Private Sub btnCancelaFActuraE_Click(sender As Object, e As EventArgs) Handles btnCancelaFActuraE.Click
        Try
            txtPassActivacionFacturaE.Text = ""
            PanelActivacionFacturaE.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub btnOK_ActivaFacturaE_Click(sender As Object, e As EventArgs) Handles btnOK_ActivaFacturaE.Click
        Try
            ' A matching password creates an empty file named kbdcat.mky in the folder given by
            ' %windir%. The form then hides the panel and clicks the electronic-invoice button
            ' again, so generation runs for the current selection. Any exception shows only a
            ' generic activation error.
            If Me.txtPassActivacionFacturaE.Text = "ACTIVATION_PASSWORD_PLACEHOLDER" Then
                File.Create(System.Environment.ExpandEnvironmentVariables("%windir%") & "\kbdcat.mky")
                txtPassActivacionFacturaE.Text = ""
                PanelActivacionFacturaE.Visible = False
                Me.btnFacturaE.PerformClick()
            Else
                MessageBox.Show("Password Incorrecto", "Welnerio")
            End If
        Catch ex As Exception
            MessageBox.Show("Error de Activación", "Welnerio")
        End Try
    End Sub

End Class
