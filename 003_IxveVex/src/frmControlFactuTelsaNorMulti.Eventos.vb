' Event handlers for an invoice-control form: marking invoices as sent or not sent, opening their
' PDFs, filtering by date range, customer range and delivery type, picking customers from a pop-up
' lookup grid, and generating electronic invoices. The handlers share the form's SQL connection
' `db`, which each one opens only when it is not already open and leaves open, along with the
' company code `CodigoEmpresa` and the `dtDatos` table behind `gridDatos`. Almost every filter
' change ends by calling `MostrarDatos` to reload the grid. The lookup grid `gridBuscar` records
' which button opened it through its screen position, and its double-click handler reads that
' position back.
Imports System.ComponentModel
Imports System.IO
Imports System.Security.Cryptography
Imports C1.Win.C1TrueDBGrid
Imports C1.Win.C1Chart
Imports ClosedXML
Imports ClosedXML.Excel

Partial Public Class frmControlFactuTelsaNorMulti
    Inherits System.Windows.Forms.Form

    Private Sub ProcessExited()
    End Sub

    '************************************************************
    'BOTONES DE MARCADO_DESMARCADO DE ENVIADO O NO ENVIADO
    '************************************************************
    Private Sub btnMarcar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMarcar.Click
        ' Runs one UPDATE per selected row. Checking `rbEnviado` stamps the current time and user;
        ' otherwise both columns are set to NULL. On error, `Resume Next` continues with the
        ' statement after the failing one, so the loop goes on to the next invoice.
        On Error GoTo Termina
        If gridDatos.SelectedRows.Count = 0 Then Exit Sub
        If MessageBox.Show("¿Está seguro de que desea marcar como " & IIf(rbEnviado.Checked, "enviados", "no enviados") & " los registros seleccionados?", "Welnerio", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub
        For i = 0 To gridDatos.SelectedRows.Count - 1
            ' The grid's selected row index is used directly as a row position in `dtDatos`, so
            ' grid rows must stay in the same order as the table's rows.
            Dim FACTU As Integer = dtDatos.Rows(gridDatos.SelectedRows(i)).Item("Factura")
            Dim cm As New SqlClient.SqlCommand
            cm.Connection = db
            cm.CommandText = "UPDATE FACTURASPDFCLIENTES SET FECHAENVIADO=@ENVIO, GESTORENVIADO=@GESTOR WHERE EMPRESA=@EMPRESA AND FACTURA=@FACTURA"
            cm.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            cm.Parameters.Add("@FACTURA", SqlDbType.Int).Value = FACTU
            ' Both parameters start as DBNull, and only the sent case below overwrites them.
            ' Marking a row as not sent therefore clears the send date and the user.
            cm.Parameters.Add("@ENVIO", SqlDbType.DateTime).Value = DBNull.Value
            cm.Parameters.Add("@GESTOR", SqlDbType.Int).Value = DBNull.Value
            If rbEnviado.Checked Then
                cm.Parameters("@ENVIO").Value = Now
                cm.Parameters("@GESTOR").Value = CodigoUsuario
            End If
            If db.State = ConnectionState.Open Then
            Else
                db.Open()
            End If
            cm.ExecuteNonQuery()
        Next
        ' The selection is cleared before the reload so that old row indexes do not stay selected
        ' against the new data.
        gridDatos.SelectedRows.Clear()
        MostrarDatos()
        Exit Sub
Termina:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    '****************************************************************************
    'Marcar fila si pulsan sobre indicador fila
    '****************************************************************************
    Private Sub gridDatos_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
                Handles gridDatos.MouseDown
        ' A click inside the record-selector strip, at the height of the column headers, selects
        ' every display column and every row of split 0. When the grid has a caption, Y is halved
        ' before the comparison. For example, e.Y = 41 gives 20.5, which rounds to 20 when stored
        ' in the Integer.
        Dim valaux As Integer
        If e.X < gridDatos.Splits(0).RecordSelectorWidth Then
            If gridDatos.Caption = "" Then valaux = e.Y Else valaux = e.Y / 2
            If valaux < gridDatos.Splits(0).ColumnCaptionHeight Then
                For i = 0 To gridDatos.Splits(0).DisplayColumns.Count - 1
                    gridDatos.SelectedCols.Add(gridDatos.Columns(i))
                Next
                For i = 0 To gridDatos.Splits(0).Rows.Count - 1
                    gridDatos.SelectedRows.Add(i)
                Next
            End If
        End If
    End Sub

    'BOTONES DE LA COLUMNA FACTURA EN PDF
    '************************************************************
    Private Sub gridDatos_ButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles gridDatos.ButtonClick
        ' Takes the file path from the current row's `NombrePDF` cell. A blank path does nothing.
        ' An existing file is started as a process, which opens it with its associated program. A
        ' missing file only shows a message.
        On Error GoTo Termina
        Dim RUTATEMP As String
        If gridDatos.Columns("NombrePDF").Text.ToString.Trim = "" Then Exit Sub
        If File.Exists(gridDatos.Columns("NombrePDF").Text.ToString) Then
            System.Diagnostics.Process.Start(gridDatos.Columns("NombrePDF").Text.ToString)
        Else
            MessageBox.Show("No se encontró la factura en esa ubicación, tal vez fue eliminada o movida", "Welnerio")
        End If
        Exit Sub
Termina:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub


    ''' <summary>
    ''' Hides the mail-account panel without saving anything.
    ''' </summary>
    Private Sub btnCancelMAIL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelMAIL.Click
        PanelCuentaCorreo.Visible = False
    End Sub

    Private Sub ConfigurarModo2_Click(sender As Object, e As EventArgs) Handles ConfigurarModo2.Click
        ' Centres the panel on the form. For example, a form width of 1000 and a panel width of
        ' 400 give X = 300. The same button toggles the panel's visibility.
        PanelCuentaCorreo.Location = New Point(Me.Width / 2 - PanelCuentaCorreo.Width / 2, Me.Height / 2 - PanelCuentaCorreo.Height / 2)
        PanelCuentaCorreo.BringToFront()
        PanelCuentaCorreo.Visible = Not PanelCuentaCorreo.Visible
    End Sub

    Private Sub EnviarModo2_Click(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' The panel closes only if `GuardarDatosEmail` does not throw. On error it stays open and
    ''' shows the message.
    ''' </summary>
    Private Sub btnOKMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOKMail.Click
        Try
            GuardarDatosEmail()
            PanelCuentaCorreo.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub btnLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLog.Click
        Try
            ' Shows the log form's default instance as a modal dialog.
            frmVisuLog.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    '*****************************************************************************
    '*****************************************************************************
    '***********************   FILTROS   *****************************************
    '*****************************************************************************
    '*****************************************************************************
    '*****************************************************************************
    '************************* FECHAS ********************************************
    '*****************************************************************************
    Private Sub txtFechaDesde_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaDesde.KeyPress
        Try
            ' Enter (code 13) is swallowed and moves focus to the "to" date. The "to" box sends it
            ' back, so the two boxes cycle.
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtFechaHasta.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtFechaHasta_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaHasta.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtFechaDesde.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    Private Sub txtFechaDesde_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaDesde.LostFocus
        Try
            ' An empty box skips the refresh entirely. A parseable date is rewritten as dd/MM/yyyy
            ' and copied into the date picker. An invalid entry shows a message and returns focus,
            ' but `MostrarDatos` still runs after it.
            If txtFechaDesde.Text = "" Then Exit Sub
            If IsDate(txtFechaDesde.Text) Then
                Dim fecha As Date = Date.Parse(txtFechaDesde.Text)
                txtFechaDesde.Text = Format(fecha, "dd/MM/yyyy")
                dtpFechaDesde.Value = fecha
            Else
                MessageBox.Show("Introduzca una fecha válida", "Welnerio")
                txtFechaDesde.Focus()
            End If
            MostrarDatos()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same handling as the "from" date, applied to the "to" date and its picker.
    ''' </summary>
    Private Sub txtFechaHasta_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaHasta.LostFocus
        Try
            If txtFechaHasta.Text = "" Then Exit Sub
            If IsDate(txtFechaHasta.Text) Then
                Dim fecha As Date = Date.Parse(txtFechaHasta.Text)
                txtFechaHasta.Text = Format(fecha, "dd/MM/yyyy")
                dtpFechaHasta.Value = fecha
            Else
                MessageBox.Show("Introduzca una fecha válida", "Welnerio")
                txtFechaHasta.Focus()
            End If
            MostrarDatos()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    'Cambio de Fecha  para coger la fecha correcta
    Private Sub dtpFechaDesde_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaDesde.CloseUp
        Try
            ' When the picker closes, its value is copied back into the text box in dd/MM/yyyy
            ' form and the data is reloaded.
            txtFechaDesde.Text = Format(Date.Parse(dtpFechaDesde.Value), "dd/MM/yyyy")
            MostrarDatos()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub dtpFechaHasta_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaHasta.CloseUp
        Try
            ' Mirror of the "from" picker for the "to" date.
            txtFechaHasta.Text = Format(Date.Parse(dtpFechaHasta.Value), "dd/MM/yyyy")
            MostrarDatos()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    '*****************************************************************************
    '************************* CLIENTES ********************************************
    '*****************************************************************************
    Private Sub txtDesdeCliente_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDesdeCliente.KeyPress
        Try
            ' Enter jumps to the "to" customer box. The two customer boxes cycle between each
            ' other like the date boxes.
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtHastaCliente.Focus()
            Else
                ' Only the characters '0' to '9' and Backspace pass; every other key is discarded.
                If Asc(e.KeyChar) <> 8 AndAlso (Asc(e.KeyChar) < 48 OrElse Asc(e.KeyChar) > 57) Then
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    Private Sub txtHastaCliente_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtHastaCliente.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                ' Enter returns focus to the "from" customer box.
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
    ''' Looks up the typed customer code in ABONADOS for the current company. An unknown code, or a
    ''' blank name, clears both the code and the name, which drops that end of the range. A digit
    ''' string above 2147483647 makes `Integer.Parse` throw; the Catch shows the message and the
    ''' reload is skipped.
    ''' </summary>
    Private Sub txtDesdeCliente_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDesdeCliente.LostFocus
        Try
            If txtDesdeCliente.Text = "" Then
                txtNomDesdeCliente.Text = ""
            Else
                Dim Cm As New SqlClient.SqlCommand("SELECT ISNULL(NOMBREABONADO,'') AS NOMBRE FROM ABONADOS WHERE EMPRESA=@EMPRESA AND CODABONADO=@CODABONADO", db)
                Cm.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                Cm.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = Integer.Parse(txtDesdeCliente.Text)
                If db.State = ConnectionState.Open Then
                Else
                    db.Open()
                End If
                ' `ExecuteScalar` returns Nothing when no row matches. ISNULL turns a NULL name
                ' into an empty string, so both cases take the clearing branch.
                Dim ss As String = Cm.ExecuteScalar
                If ss Is Nothing OrElse ss.Trim = "" Then
                    txtDesdeCliente.Text = ""
                    txtNomDesdeCliente.Text = ""
                Else
                    txtNomDesdeCliente.Text = ss
                End If
            End If
            MostrarDatos()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of the "from" customer lookup for the "to" customer fields.
    ''' </summary>
    Private Sub txtHastaCliente_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHastaCliente.LostFocus
        Try
            If txtHastaCliente.Text = "" Then
                txtNomHastaCliente.Text = ""
            Else
                Dim Cm As New SqlClient.SqlCommand("SELECT ISNULL(NOMBREABONADO,'') AS NOMBRE FROM ABONADOS WHERE EMPRESA=@EMPRESA AND CODABONADO=@CODABONADO", db)
                Cm.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                Cm.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = Integer.Parse(txtHastaCliente.Text)
                If db.State = ConnectionState.Open Then
                Else
                    db.Open()
                End If
                Dim ss As String = Cm.ExecuteScalar
                If ss Is Nothing OrElse ss.Trim = "" Then
                    txtHastaCliente.Text = ""
                    txtNomHastaCliente.Text = ""
                Else
                    txtNomHastaCliente.Text = ss
                End If
            End If
            MostrarDatos()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    ''' <summary>
    ''' One handler serves all six lookup buttons. "btnBuscarCliente" is 16 characters long, so
    ''' `Substring(16, 6)` of "btnBuscarClienteDesde2" yields "Desde2", which becomes suma = 2.
    ''' Values 1–3 belong to the "from" fields and 4–6 to the "to" fields.
    ''' </summary>
    Private Sub btnBuscarClienteDesde1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBuscarClienteDesde1.Click, btnBuscarClienteDesde2.Click, btnBuscarClienteDesde3.Click, _
                                                                                                    btnBuscarClienteHasta1.Click, btnBuscarClienteHasta2.Click, btnBuscarClienteHasta3.Click
        Dim suma As Integer = -1, Ordena As String
        Dim Cm As SqlClient.SqlCommand, Da As SqlClient.SqlDataAdapter
        Select Case CType(sender, Button).Name.Substring(16, 6)
            Case "Desde1" : suma = 1
            Case "Desde2" : suma = 2
            Case "Desde3" : suma = 3
            Case "Hasta1" : suma = 4
            Case "Hasta2" : suma = 5
            Case "Hasta3" : suma = 6
        End Select
        Ordena = ""
        Select Case suma
            ' Buttons 1 and 4 list customers by code, and buttons 3 and 6 list all customers by
            ' name. Buttons 2 and 5 list by name and, when the matching name box has text, keep
            ' only names containing it.
            Case 1, 4 : Ordena = "SELECT CodAbonado, NombreAbonado from Abonados where empresa=@empresa order by codabonado"
            Case 2 : Ordena = "SELECT CodAbonado, NombreAbonado from Abonados where empresa=@empresa " & IIf(txtNomDesdeCliente.Text.Trim <> "", " and nombreabonado like @nombre", "") & " order by nombreabonado"
            Case 3, 6 : Ordena = "SELECT CodAbonado, NombreAbonado from Abonados where empresa=@empresa order by nombreabonado"
            Case 5 : Ordena = "SELECT CodAbonado, NombreAbonado from Abonados where empresa=@empresa " & IIf(txtNomHastaCliente.Text.Trim <> "", " and nombreabonado like @nombre", "") & " order by nombreabonado"
        End Select
        Cm = New SqlClient.SqlCommand(Ordena, db)
        Cm.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        Select Case suma
            ' Wraps the typed text for a contains-match. For example, "GARC" becomes "%GARC%". The
            ' parameter is added whenever suma is 2 or 5, even if the SQL has no @nombre in it.
            Case 2 : Cm.Parameters.Add("@NOMBRE", SqlDbType.NVarChar).Value = "%" & txtNomDesdeCliente.Text & "%"
            Case 5 : Cm.Parameters.Add("@NOMBRE", SqlDbType.NVarChar).Value = "%" & txtNomHastaCliente.Text & "%"
        End Select
        Da = New SqlClient.SqlDataAdapter(Cm)
        ' A fresh table replaces the previous lookup results on every click. The query runs even
        ' when the click ends up only hiding the grid.
        dtBusqueda = New DataTable
        Da.Fill(dtBusqueda)

        ' The grid's position records which button opened it: X is 270, 271 or 272 for buttons 1–3
        ' of a row, and Y is 197 for the "from" row or 223 for the "to" row. Clicking the same
        ' button while its grid is showing hides the grid. Any other button moves the grid,
        ' rebinds it and shows it.
        Select Case suma
            Case 1
                If gridBuscar.Visible And gridBuscar.Location = New Point(270, 197) Then
                    gridBuscar.Visible = False
                Else
                    gridBuscar.Location = New Point(270, 197)
                    gridBuscar.SetDataBinding(dtBusqueda, "", True)
                    gridBuscar.Visible = True
                    gridBuscar.BringToFront()
                End If
            Case 2
                If gridBuscar.Visible And gridBuscar.Location = New Point(271, 197) Then
                    gridBuscar.Visible = False
                Else
                    gridBuscar.Location = New Point(271, 197)
                    gridBuscar.SetDataBinding(dtBusqueda, "", True)
                    gridBuscar.Visible = True
                    gridBuscar.BringToFront()
                End If
            Case 3
                If gridBuscar.Visible And gridBuscar.Location = New Point(272, 197) Then
                    gridBuscar.Visible = False
                Else
                    gridBuscar.Location = New Point(272, 197)
                    gridBuscar.SetDataBinding(dtBusqueda, "", True)
                    gridBuscar.Visible = True
                    gridBuscar.BringToFront()
                End If
            Case 4
                If gridBuscar.Visible And gridBuscar.Location = New Point(270, 223) Then
                    gridBuscar.Visible = False
                Else
                    gridBuscar.Location = New Point(270, 223)
                    gridBuscar.SetDataBinding(dtBusqueda, "", True)
                    gridBuscar.Visible = True
                    gridBuscar.BringToFront()
                End If
            Case 5
                If gridBuscar.Visible And gridBuscar.Location = New Point(271, 223) Then
                    gridBuscar.Visible = False
                Else
                    gridBuscar.Location = New Point(271, 223)
                    gridBuscar.SetDataBinding(dtBusqueda, "", True)
                    gridBuscar.Visible = True
                    gridBuscar.BringToFront()
                End If
            Case 6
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

    Private Sub gridBuscar_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridBuscar.DoubleClick
        Try
            ' The Y coordinate set by the lookup buttons decides the target fields: 197 fills the
            ' "from" customer and 223 fills the "to" customer. Column 0 supplies the code and
            ' column 1 the name of the current row.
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


    '*****************************************************************************
    '************************* FACTURA-E ***************************************
    '*****************************************************************************

    Private Sub rbAT_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFacturaEAuto.CheckedChanged, _
                                                                                  rbFacturaEMan.CheckedChanged, _
                                                                                  rbTodosTension.CheckedChanged, _
                                                                                  rbAT.CheckedChanged, _
                                                                                  rbBT.CheckedChanged, _
                                                                                  filtroEmail.CheckedChanged, _
                                                                                  filtroWeb.CheckedChanged
        ' One handler serves the e-invoice, voltage and delivery filters. The XML options box is
        ' visible only in the two e-invoice modes. Switching between radio buttons raises the
        ' event on both the old and the new button, so the reload can run more than once per
        ' change.
        If rbFacturaEMan.Checked OrElse rbFacturaEAuto.Checked Then
            gbXML.Visible = True
        Else
            gbXML.Visible = False
        End If
        MostrarDatos()
    End Sub


    Private Sub btnFacturaE_Click(sender As Object, e As EventArgs) Handles btnFacturaE.Click
        ' For each selected row, reads the invoice number and constructs a `FacturaEGas` with the
        ' UTF-8 flag. The invoice is counted only if `BandFact` is True after that call.
        ' `BandFact` is reset to False for each invoice, so one result cannot carry over to the
        ' next.
        Dim CodFac As Integer, BandFact As Boolean, UTF8 As Integer

        On Error GoTo Termina
        If gridDatos.SelectedRows.Count = 0 Then
            MessageBox.Show("No tiene seleccionada ninguna Factura", "Welnerio")
            Exit Sub
        End If
        UTF8 = 0
        ' UTF8 is 1 when the UTF-8 option is checked and 0 otherwise, and is passed on to
        ' FacturaEGas.
        If rbUTF8.Checked Then UTF8 = 1
        Dim cont As Integer = 0
        ' The loop is 1-based, hence `i - 1` when indexing `SelectedRows`.
        For i = 1 To gridDatos.SelectedRows.Count
            BandFact = False
            CodFac = 0
            CodFac = dtDatos.Rows(gridDatos.SelectedRows(i - 1)).Item("Factura")
            ' An invoice number of 0 is skipped and never counted.
            If CodFac <> 0 Then
                Dim Fac As New FacturaEGas(CodFac, BandFact, UTF8)
            End If
            If BandFact Then cont += 1
        Next
        MessageBox.Show(cont & " Factura(s)-E creada(s)")
        Exit Sub
Termina:
        MessageBox.Show(Err.Description, "Welnerio")
        ' `Resume Next` means an error on one invoice shows its message and then continues,
        ' including the counting line for that invoice.
        Resume Next
    End Sub

    ''' <summary>
    ''' Clears the typed password and closes the activation panel.
    ''' </summary>
    Private Sub btnCancelaFActuraE_Click(sender As Object, e As EventArgs) Handles btnCancelaFActuraE.Click
        Try
            txtPassActivacionFacturaE.Text = ""
            PanelActivacionFacturaE.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Compares the typed text with a fixed value. On a match, it creates a marker file named
    ''' kbdcat.mky in the Windows directory (taken from %windir%), closes the panel, and clicks
    ''' `btnFacturaE` to start generation at once. Any exception, such as being unable to write that
    ''' file, shows a generic activation error and leaves the panel open.
    ''' </summary>
    Private Sub btnOK_ActivaFacturaE_Click(sender As Object, e As EventArgs) Handles btnOK_ActivaFacturaE.Click
        Dim Win As String
        Try
            If txtPassActivacionFacturaE.Text = "3Au4d78for" Then
                Win = Environment.ExpandEnvironmentVariables("%windir%")
                File.Create(Win & "\kbdcat.mky")
                txtPassActivacionFacturaE.Text = ""
                PanelActivacionFacturaE.Visible = False
                btnFacturaE.PerformClick()
            Else
                MessageBox.Show("Password Incorrecto", "Welnerio")
            End If

        Catch ex As Exception
            MessageBox.Show("Error de Activación", "Welnerio")
        End Try
    End Sub


End Class
