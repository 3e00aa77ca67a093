' Loads GISLogSincro rows joined to Abonados (Elemento 'PS') or to Centros (Elemento 'CT') into
' two DataViews and binds each view to its grid. It then narrows them on the client with RowFilter
' expressions built from the filter text boxes. The load methods must run first: they fill the
' date boxes with the current month and create the views, and the filter methods do nothing while
' their view is still Nothing. Enter steps through the filter boxes in a fixed chain, and leaving
' any box or closing a date picker re-applies the filter. The file also holds a
' semicolon-separated DataTable writer, a count of GISMovimientos rows with no fecha, and a typed
' Crystal Reports class that exposes the report's eight sections.
Imports System.Data.SqlClient
Imports C1.Win.C1TrueDBGrid
Imports System.IO
Imports System.IO.Compression
Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine
Imports DataDis.FuncionesPublicasDatadis

Partial Public Class frmSincronizacionGIS_SIGE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds every Centros log row loaded by cargarLogCentros. FiltrarCentros only changes its
    ''' RowFilter, so filtering never goes back to the database. Each reload replaces the view and
    ''' drops any filter already applied.
    ''' </summary>
    Dim dvDatosCentros As DataView
    ''' <summary>
    ''' Plays the same role for the Abonados log: cargarLogAbonados sets it and FiltrarAbonados
    ''' filters it.
    ''' </summary>
    Dim dvDatosAbonados As DataView

    ''' <summary>
    ''' Declared WithEvents so the CloseUp handlers below can attach to these pickers through
    ''' Handles clauses.
    ''' </summary>
    Friend WithEvents dtpFechaHastaAbonadosLog As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFechaDesdeAbonadosLog As System.Windows.Forms.DateTimePicker


#Region "LOGS"
    ''' <summary>
    ''' Runs the query on each call and binds the result without a filter. The month bounds written
    ''' into the date boxes only restrict the grid once FiltrarAbonados runs, for example when one
    ''' of those boxes loses focus.
    ''' </summary>
    Public Sub cargarLogAbonados()
        Try
            'Cargamos el ultimo mes
            txtFechaDesdeAbonadosLog.Text = "01/" & Format(Now.Month, "00") & "/" & Format(Now.Year, "0000")
            ' The text is built day first, so DateTime.Parse yields the 1st of the current month
            ' only under a culture that reads day/month/year. Every other date box here is read in
            ' the same order.
            dtpFechaDesdeAbonadosLog.Value = DateTime.Parse(txtFechaDesdeAbonadosLog.Text)
            ' One month after the 1st, less one day, is the month's last day. From the 1st of a
            ' 30-day month, AddMonths(1) reaches the 1st of the next month and AddDays(-1) goes
            ' back to day 30.
            dtpFechaHastaAbonadosLog.Value = dtpFechaDesdeAbonadosLog.Value.AddMonths(1).AddDays(-1)
            txtFechaHastaAbonadosLog.Text = Format(dtpFechaHastaAbonadosLog.Value, "dd/MM/yyyy")

            Dim data As New DataTable
            Dim da As SqlClient.SqlDataAdapter
            Dim command As New SqlClient.SqlCommand
            command.Connection = db
            ' The left joins keep log rows whose detail tables have no match, but the WHERE test
            ' on Abonados.empresa drops any row with no matching Abonados record. A record with
            ' several contadores rows appears once per contadores row. The column names that
            ' FiltrarAbonados uses (CUPS, CodAbonado, NombreAbonado, NomCentro, Ciudad, Resultado,
            ' FechaEnvio, Empresa) come from this select list.
            command.CommandText = "select CUPS, CodAbonado, NombreAbonado, contadores.numero, centros.NomCentro, Ciudades.[texto-ciudad] as Ciudad, Domicilios.nombreCalle, GISLogSincro.* " & _
                " from GISLogSincro " & _
                " left join Abonados on GISLogSincro.Empresa = Abonados.empresa and GISLogSincro.Identificador = Abonados.CodAbonado " & _
                " left join contadores on abonados.empresa = contadores.empresa and abonados.codabonado = contadores.abonado " & _
                " left join centros on abonados.empresa = centros.empresa and abonados.centrotransformacion = centros.codcentro " & _
                " left join Ciudades on abonados.empresa = Ciudades.empresa and abonados.ciudad = Ciudades.codigo " & _
                " left join Domicilios on abonados.empresa = Domicilios.empresa and abonados.ciudad = domicilios.ciudad and abonados.domicilio = DOMICILIOS.Codigo " & _
                " where Abonados.empresa = @empresa and GISLogSincro.Elemento = 'PS'" & _
                " order by FechaEnvio "
            ' The company code goes to the server as a parameter here, while the filter methods
            ' write the same value directly into the RowFilter text.
            command.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            da = New SqlClient.SqlDataAdapter(command)
            da.Fill(data)
            dvDatosAbonados = New DataView(data)

            ' Both branches bind the same way, so an empty result still replaces whatever the grid
            ' showed before; only the label text differs.
            If data.Rows.Count <> 0 Then
                gridAbonadosLog.SetDataBinding(dvDatosAbonados, "", True)
                lblResultadoAbonadosLog.Text = data.Rows.Count & " resultados"
            Else
                gridAbonadosLog.SetDataBinding(dvDatosAbonados, "", True)
                lblResultadoAbonadosLog.Text = "0 resultados"
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the whole RowFilter from every box on each call, so clearing a box removes its
    ''' condition. Conditions are combined with and. Returns at once until cargarLogAbonados has
    ''' created the view.
    ''' </summary>
    Private Sub FiltrarAbonados()
        Try
            If dvDatosAbonados Is Nothing Then Exit Sub


            ' Every expression starts with the company test, so each later condition can simply
            ' begin with "and".
            Dim select_filtrado As String = "Empresa=" & CodigoEmpresa & " "

            If txtCodAbonadoLog.Text <> "" Then
                ' The code is placed without quotes, so it is compared as a number. Text that is
                ' not a number makes the expression invalid, and the Catch shows the message.
                select_filtrado = select_filtrado & "and CodAbonado=" & txtCodAbonadoLog.Text & " "
            End If

            If txtCUPSLog.Text <> "" Then
                ' Doubling single quotes keeps any quote the user typed inside the string literal
                ' of the DataView expression. The surrounding % signs turn it into a contains
                ' match.
                select_filtrado = select_filtrado & "and CUPS like '%" & txtCUPSLog.Text.Replace("'", "''") & "%' "
            End If

            If txtNombreAbonadoLog.Text <> "" Then
                select_filtrado = select_filtrado & "and NombreAbonado like '%" & txtNombreAbonadoLog.Text.Replace("'", "''") & "%' "
            End If

            If txtCentroAbonadoLog.Text <> "" Then
                select_filtrado = select_filtrado & "and NomCentro like '%" & txtCentroAbonadoLog.Text.Replace("'", "''") & "%' "
            End If

            If txtFechaDesdeAbonadosLog.Text <> "" Then
                ' The two bounds cover whole days, from 00:00 on the first date to the end of the
                ' last.
                select_filtrado = select_filtrado & "and FechaEnvio >= '" & txtFechaDesdeAbonadosLog.Text & " 00:00' "
            End If

            If txtFechaHastaAbonadosLog.Text <> "" Then
                ' Adding one day and comparing with < keeps every time of day on the last date.
                ' For example, a Hasta of day 30 in a 30-day month gives a bound of 00:00 on the
                ' 1st of the next month. CStr of a date at midnight yields only the date part, so
                ' " 00:00" can be appended after it.
                select_filtrado = select_filtrado & "and FechaEnvio < '" & CStr(DateTime.Parse(txtFechaHastaAbonadosLog.Text).Date.AddDays(1)) & " 00:00' "
            End If

            If txtPoblacionAbonadoLog.Text <> "" Then
                select_filtrado = select_filtrado & "and Ciudad like '%" & txtPoblacionAbonadoLog.Text.Replace("'", "''") & "%' "
            End If

            If txtResultadoAbonadoLog.Text <> "" Then
                select_filtrado = select_filtrado & "and Resultado like '%" & txtResultadoAbonadoLog.Text.Replace("'", "''") & "%' "
            End If

            ' Assigning RowFilter re-evaluates the view at once, and the bound grid follows it.
            ' Because it is assigned only after the whole string is built, an error while building
            ' the string leaves the previous filter in force.
            dvDatosAbonados.RowFilter = select_filtrado
            ' ToTable copies the visible rows into a new table, so this count matches the rows the
            ' grid shows after filtering.
            lblResultadoAbonadosLog.Text = dvDatosAbonados.ToTable.Rows.Count & " resultados"

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same steps as cargarLogAbonados, but for the Centros log and its grid, label and
    ''' date boxes.
    ''' </summary>
    Public Sub cargarLogCentros()
        Try
            'Cargamos el ultimo mes
            txtFechaDesdeLogCentros.Text = "01/" & Format(Now.Month, "00") & "/" & Format(Now.Year, "0000")
            dtpFechaDesdeLogCentros.Value = DateTime.Parse(txtFechaDesdeLogCentros.Text)
            dtpFechaHastaLogCentros.Value = dtpFechaDesdeLogCentros.Value.AddMonths(1).AddDays(-1)
            txtFechaHastaLogCentros.Text = Format(dtpFechaHastaLogCentros.Value, "dd/MM/yyyy")

            Dim data As New DataTable
            Dim da As SqlClient.SqlDataAdapter
            Dim command As New SqlClient.SqlCommand
            command.Connection = db
            ' Joins only Centros, matching Identificador to CodCentro. The WHERE test on
            ' Centros.empresa drops log rows that have no matching centre. The filter columns
            ' CodCentro, NomCentro, Direccion, Poblacion and CodPostal come from this list.
            command.CommandText = "select centros.CodCentro,centros.NomCentro,centros.Direccion,centros.Poblacion,centros.CodPostal, GISLogSincro.* " & _
                " from GISLogSincro " & _
                " left join Centros on GISLogSincro.Empresa = centros.empresa and GISLogSincro.Identificador = centros.CodCentro " & _
                " where Centros.empresa = @empresa and GISLogSincro.Elemento = 'CT'" & _
                " order by FechaEnvio "
            command.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            da = New SqlClient.SqlDataAdapter(command)
            da.Fill(data)
            ' This view is what FiltrarCentros checks for Nothing; until this line runs, every
            ' filter event returns without effect.
            dvDatosCentros = New DataView(data)

            If data.Rows.Count <> 0 Then
                gridCentrosLog.SetDataBinding(dvDatosCentros, "", True)
                lblResultadoLogCentros.Text = data.Rows.Count & " resultados"
            Else
                gridCentrosLog.SetDataBinding(dvDatosCentros, "", True)
                lblResultadoLogCentros.Text = "0 resultados"
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors FiltrarAbonados using the Centros columns: it rebuilds every condition on each call
    ''' and does nothing before cargarLogCentros has run.
    ''' </summary>
    Private Sub FiltrarCentros()
        Try
            If dvDatosCentros Is Nothing Then Exit Sub


            Dim select_filtrado As String = "Empresa=" & CodigoEmpresa & " "

            If txtCodCentroLog.Text <> "" Then
                ' Placed without quotes like CodAbonado, so only numeric text gives a valid
                ' expression.
                select_filtrado = select_filtrado & "and CodCentro=" & txtCodCentroLog.Text & " "
            End If

            If txtNombreCentroLog.Text <> "" Then
                select_filtrado = select_filtrado & "and NomCentro like '%" & txtNombreCentroLog.Text.Replace("'", "''") & "%' "
            End If

            If txtDireccionCentroLog.Text <> "" Then
                select_filtrado = select_filtrado & "and Direccion like '%" & txtDireccionCentroLog.Text.Replace("'", "''") & "%' "
            End If

            ' The two bounds cover whole days, from 00:00 on the first date to the end of the last.
            If txtFechaDesdeLogCentros.Text <> "" Then
                select_filtrado = select_filtrado & "and FechaEnvio >= '" & txtFechaDesdeLogCentros.Text & " 00:00' "
            End If

            If txtFechaHastaLogCentros.Text <> "" Then
                ' Uses the same next-day bound as in FiltrarAbonados. Text that DateTime.Parse
                ' cannot read lands in the Catch before RowFilter is touched.
                select_filtrado = select_filtrado & "and FechaEnvio < '" & CStr(DateTime.Parse(txtFechaHastaLogCentros.Text).Date.AddDays(1)) & " 00:00' "
            End If

            If txtPoblacionCentroLog.Text <> "" Then
                select_filtrado = select_filtrado & "and Poblacion like '%" & txtPoblacionCentroLog.Text.Replace("'", "''") & "%' "
            End If

            If txtCPCentroLog.Text <> "" Then
                ' CodPostal is matched with LIKE, so a partial postal code matches any code that
                ' contains it.
                select_filtrado = select_filtrado & "and CodPostal like '%" & txtCPCentroLog.Text.Replace("'", "''") & "%' "
            End If

            If txtResultadoCentroLog.Text <> "" Then
                select_filtrado = select_filtrado & "and Resultado like '%" & txtResultadoCentroLog.Text.Replace("'", "''") & "%' "
            End If

            dvDatosCentros.RowFilter = select_filtrado
            lblResultadoLogCentros.Text = dvDatosCentros.ToTable.Rows.Count & " resultados"

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

#Region "Eventos"
    ''' <summary>
    ''' Copies the picked date into the text box, which is the only place the filter reads dates
    ''' from, and then refilters. The picker value itself is never read by FiltrarCentros.
    ''' </summary>
    Private Sub dtpFechaDesdeLogCentros_CloseUp(ByVal sender As Object, ByVal e As EventArgs) Handles dtpFechaDesdeLogCentros.CloseUp
        txtFechaDesdeLogCentros.Text = dtpFechaDesdeLogCentros.Value.Date
        FiltrarCentros()
    End Sub
    Private Sub dtpFechaHastaLogCentros_CloseUp(ByVal sender As Object, ByVal e As EventArgs) Handles dtpFechaHastaLogCentros.CloseUp
        txtFechaHastaLogCentros.Text = dtpFechaHastaLogCentros.Value.Date
        FiltrarCentros()
    End Sub

    ''' <summary>
    ''' Enter moves to the next filter box and selects its text so typing replaces it; Handled keeps
    ''' the Enter character out of the box. The focus change raises LostFocus on this box, which
    ''' refilters. The Centros chain runs fecha desde, fecha hasta, code, name, address, población,
    ''' postal code, resultado.
    ''' </summary>
    Private Sub txtFechaDesdeLogCentros_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaDesdeLogCentros.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                e.Handled = True
                txtFechaHastaLogCentros.Focus()
                txtFechaHastaLogCentros.SelectionStart = 0
                txtFechaHastaLogCentros.SelectionLength = txtFechaHastaLogCentros.Text.Length
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' This is the next step in the Centros chain, from the end date to the centre code box.
    ''' </summary>
    Private Sub txtFechaHastaLogCentros_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaHastaLogCentros.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                e.Handled = True
                txtCodCentroLog.Focus()
                txtCodCentroLog.SelectionStart = 0
                txtCodCentroLog.SelectionLength = txtCodCentroLog.Text.Length
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub txtCodCentroLog_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCodCentroLog.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                e.Handled = True
                txtNombreCentroLog.Focus()
                txtNombreCentroLog.SelectionStart = 0
                txtNombreCentroLog.SelectionLength = txtNombreCentroLog.Text.Length
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' This step moves from the name box to the address box.
    ''' </summary>
    Private Sub txtNombreCentroLog_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNombreCentroLog.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                e.Handled = True
                txtDireccionCentroLog.Focus()
                txtDireccionCentroLog.SelectionStart = 0
                txtDireccionCentroLog.SelectionLength = txtDireccionCentroLog.Text.Length
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub txtDireccionCentroLog_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDireccionCentroLog.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                e.Handled = True
                txtPoblacionCentroLog.Focus()
                txtPoblacionCentroLog.SelectionStart = 0
                txtPoblacionCentroLog.SelectionLength = txtPoblacionCentroLog.Text.Length
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub txtPoblacionCentroLog_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPoblacionCentroLog.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                e.Handled = True
                txtCPCentroLog.Focus()
                txtCPCentroLog.SelectionStart = 0
                txtCPCentroLog.SelectionLength = txtCPCentroLog.Text.Length
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Runs on every key, not only Enter. KeyPress fires before the character reaches Text, so the
    ''' filter uses the text as it stood before this key. The LostFocus handler applies the complete
    ''' text later.
    ''' </summary>
    Private Sub txtResultadoCentroLog_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtResultadoCentroLog.KeyPress
        FiltrarCentros()
    End Sub

    ''' <summary>
    ''' A single handler covers all eight Centros filter boxes, so leaving any of them by mouse, Tab
    ''' or the Enter chain refilters.
    ''' </summary>
    Private Sub txtFiltrosCentros_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtFechaHastaLogCentros.LostFocus, txtFechaDesdeLogCentros.LostFocus, txtResultadoCentroLog.LostFocus, txtCPCentroLog.LostFocus, txtPoblacionCentroLog.LostFocus, txtDireccionCentroLog.LostFocus, txtNombreCentroLog.LostFocus, txtCodCentroLog.LostFocus
        FiltrarCentros()
    End Sub
    ''' <summary>
    ''' This is the last forward step of the Centros chain, ending at the Resultado box, which has
    ''' no onward Enter step.
    ''' </summary>
    Private Sub txtCPCentroLog_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCPCentroLog.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                e.Handled = True
                txtResultadoCentroLog.Focus()
                txtResultadoCentroLog.SelectionStart = 0
                txtResultadoCentroLog.SelectionLength = txtResultadoCentroLog.Text.Length
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    ''' <summary>
    ''' Behaves like the Centros pickers: the picked date goes into the text box and FiltrarAbonados
    ''' reads it from there.
    ''' </summary>
    Private Sub dtpFechaDesdeAbonadosLog_CloseUp(ByVal sender As Object, ByVal e As EventArgs) Handles dtpFechaDesdeAbonadosLog.CloseUp
        txtFechaDesdeAbonadosLog.Text = dtpFechaDesdeAbonadosLog.Value.Date
        FiltrarAbonados()
    End Sub
    Private Sub dtpFechaHastaAbonadosLog_CloseUp(ByVal sender As Object, ByVal e As EventArgs) Handles dtpFechaHastaAbonadosLog.CloseUp
        txtFechaHastaAbonadosLog.Text = dtpFechaHastaAbonadosLog.Value.Date
        FiltrarAbonados()
    End Sub
    ''' <summary>
    ''' The Abonados Enter chain runs fecha desde, fecha hasta, CUPS, code, name, centre, población,
    ''' resultado, with each step selecting the next box's text.
    ''' </summary>
    Private Sub txtFechaDesdeAbonadosLog_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaDesdeAbonadosLog.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                e.Handled = True
                txtFechaHastaAbonadosLog.Focus()
                txtFechaHastaAbonadosLog.SelectionStart = 0
                txtFechaHastaAbonadosLog.SelectionLength = txtFechaHastaAbonadosLog.Text.Length
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub txtFechaHastaAbonadosLog_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaHastaAbonadosLog.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                e.Handled = True
                txtCUPSLog.Focus()
                txtCUPSLog.SelectionStart = 0
                txtCUPSLog.SelectionLength = txtCUPSLog.Text.Length
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' This step moves from CUPS to the numeric code box, whose text the filter places unquoted.
    ''' </summary>
    Private Sub txtCUPSLog_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCUPSLog.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                e.Handled = True
                txtCodAbonadoLog.Focus()
                txtCodAbonadoLog.SelectionStart = 0
                txtCodAbonadoLog.SelectionLength = txtCodAbonadoLog.Text.Length
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub txtCodAbonadoLog_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCodAbonadoLog.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                e.Handled = True
                txtNombreAbonadoLog.Focus()
                txtNombreAbonadoLog.SelectionStart = 0
                txtNombreAbonadoLog.SelectionLength = txtNombreAbonadoLog.Text.Length
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub txtNombreAbonadoLog_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNombreAbonadoLog.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                e.Handled = True
                txtCentroAbonadoLog.Focus()
                txtCentroAbonadoLog.SelectionStart = 0
                txtCentroAbonadoLog.SelectionLength = txtCentroAbonadoLog.Text.Length
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub txtCentroAbonadoLog_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCentroAbonadoLog.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                e.Handled = True
                txtPoblacionAbonadoLog.Focus()
                txtPoblacionAbonadoLog.SelectionStart = 0
                txtPoblacionAbonadoLog.SelectionLength = txtPoblacionAbonadoLog.Text.Length
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' This is the last forward step, ending at the Resultado box.
    ''' </summary>
    Private Sub txtPoblacionAbonadoLog_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPoblacionAbonadoLog.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                e.Handled = True
                txtResultadoAbonadoLog.Focus()
                txtResultadoAbonadoLog.SelectionStart = 0
                txtResultadoAbonadoLog.SelectionLength = txtResultadoAbonadoLog.Text.Length
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Works like the Centros Resultado box: it refilters on each key with the text from before
    ''' that key.
    ''' </summary>
    Private Sub txtResultadoAbonadoLog_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtResultadoAbonadoLog.KeyPress
        FiltrarAbonados()
    End Sub


    ''' <summary>
    ''' Covers all eight Abonados filter boxes, so any focus change away from one of them refilters.
    ''' </summary>
    Private Sub txtFiltrosAbonadosLog_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtResultadoAbonadoLog.LostFocus, txtPoblacionAbonadoLog.LostFocus, txtCentroAbonadoLog.LostFocus, txtNombreAbonadoLog.LostFocus, txtCodAbonadoLog.LostFocus, txtCUPSLog.LostFocus, txtFechaHastaAbonadosLog.LostFocus, txtFechaDesdeAbonadosLog.LostFocus
        FiltrarAbonados()
    End Sub

#End Region

#End Region

#Region "Funciones comunes"

    ''' <summary>
    ''' Counts the GISMovimientos rows for the company and the given Elemento whose fecha is still
    ''' null. A Nothing element is sent as an empty string, which matches only rows whose Elemento
    ''' is empty. On error it shows a message and returns 0, so a caller sees the same value for a
    ''' failure as for no rows.
    ''' </summary>
    Private Function getNMarcados(ByVal _elemento As String) As Integer
        Try
            Dim data As New DataTable
            Dim da As SqlClient.SqlDataAdapter
            Dim command As New SqlClient.SqlCommand
            command.Connection = db
            command.CommandText = "Select count(*) from GISMovimientos where empresa = @empresa and Elemento = @elemento and fecha is null "
            command.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            command.Parameters.AddWithValue("@elemento", If(_elemento, ""))
            da = New SqlDataAdapter(command)
            Dim sbk As New SqlClient.SqlCommandBuilder(da)
            da.Fill(data)
            ' count(*) returns one row with one column. That value goes through CStr and
            ' Integer.Parse to become the result.
            Return Integer.Parse(CStr(data.Rows.Item(0).ItemArray(0)))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
            Return 0
        End Try
    End Function


#End Region


End Class

''' <summary>
''' Writes a DataTable as text lines, one per row, with fields joined by semicolons. The header line
''' is optional.
''' </summary>
Public Class Rfc4180Writerr
    ''' <summary>
    ''' Writes the contents of a System.Data.DataTable to a CSV file in accordance with RFC 4180.
    ''' </summary>
    ''' <param name="sourceTable">The System.Data.DataTable to export.</param>
    ''' <param name="writer">TextWriter where the data is going to be write </param>
    ''' <param name="includeHeaders">Flag to indicate if the comma-delimited file should
    ''' include column headers in the first line.  This is done by default by
    ''' in the majority of cases, but this flag is provided for compliance.</param>
    Public Shared Sub WriteDataTable(ByVal sourceTable As DataTable, ByVal writer As TextWriter, ByVal includeHeaders As Boolean)
        If includeHeaders Then
            Dim headerValues As List(Of String) = New List(Of String)()
            ' Headers follow the Columns order, which is also the ItemArray order used for each
            ' row below, so header and values line up.
            For Each column As DataColumn In sourceTable.Columns
                headerValues.Add(column.ColumnName)
            Next
            writer.WriteLine(String.Join(";", headerValues.ToArray()))
        End If
        Dim fields As String()
        fields = Nothing

        For Each row As DataRow In sourceTable.Rows
            ' Each cell goes through ToString, so a DBNull cell becomes an empty field, and values
            ' are written exactly as ToString returns them.
            fields = row.ItemArray.Select(Function(obj) obj.ToString()).ToArray()
            writer.WriteLine(String.Join(";", fields))
        Next
        ' Flushes buffered text but leaves the writer open; disposing it is up to the caller.
        writer.Flush()
    End Sub
End Class

''' <summary>
''' This typed report class points the report engine at an embedded report resource and exposes that
''' report's sections by position.
''' </summary>
Public Class devolendisco
    Inherits ReportClass

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The setter ignores any assigned value, so the resource name stays fixed.
    ''' </summary>
    Public Overrides Property ResourceName() As String
        Get
            Return "devolendisco.rpt"
        End Get
        Set(ByVal value As String)
            '  Do nothing
        End Set
    End Property

    Public Overrides Property NewGenerator() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            '  Do nothing
        End Set
    End Property

    Public Overrides Property FullResourceName() As String
        Get
            ' This is the full resource name with the IxveVex prefix, paired with the short name
            ' above; its setter also ignores assignments.
            Return "IxveVex.devolendisco.rpt"
        End Get
        Set(ByVal value As String)
            '  Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Each section property returns ReportDefinition.Sections at a fixed index from 0 to 7, so the
    ''' indexes must match the section order stored in the report file. The attributes hide these
    ''' properties from the property grid and from designer serialization.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ReportHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(0)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property PageHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(1)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property GroupHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(2)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property DetailSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(3)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property GroupFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(4)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ReportFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(5)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ReportFooterSection2() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(6)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property PageFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Index 7 is the last section. Adding or removing a section in the report shifts every
            ' index after it.
            Return Me.ReportDefinition.Sections(7)
        End Get
    End Property

End Class
