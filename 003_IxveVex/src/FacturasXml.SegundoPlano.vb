' Holds the background-work handlers, small settings lookups and input handlers for the invoice
' XML form. Heavy jobs run on BackgroundWorker components: DoWork calls a loading, importing or
' processing routine, and RunWorkerCompleted copies the shared counter conta into lbConta, hides
' the progress panel Panel10 and re-enables the controls that bloqueaBotones disabled. The lookup
' functions query per-company settings through the shared connection db and return a fixed default
' when nothing usable is found. The other handlers delete the selected invoices, keyed by data
' read from each row's stored XML, look up subscribers by code or by name, and keep date text
' boxes and date pickers in step.
Partial Public Class FacturasXml
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the NoCompararLectura setting for the company passed in, not for CodigoEmpresa, from
    ''' ParametrosNetXML. Any error shows a message and Resume Next carries on with the next
    ''' statement, so the function still returns the value already assigned.
    ''' </summary>
    Public Function NoCompararLectura(ByVal Empresa As Integer) As Integer
        On Error GoTo Err_

        ' Set before the query so that a missing row, a DBNull value or an error all give 0.
        NoCompararLectura = 0

        Dim sql As New SqlClient.SqlCommand("select NoCompararLectura from ParametrosNetXML where empresa=" & Empresa, db)
        Dim da As New SqlClient.SqlDataAdapter(sql)
        Dim cb As SqlClient.SqlCommandBuilder = New SqlClient.SqlCommandBuilder(da)
        Dim dt As New DataTable
        da.Fill(dt)
        If dt.Rows.Count <> 0 Then
            ' The object value is converted to Integer implicitly when assigned to the function
            ' result.
            If dt(0)("NoCompararLectura") IsNot Nothing AndAlso dt(0)("NoCompararLectura") IsNot DBNull.Value Then NoCompararLectura = dt(0)("NoCompararLectura")
        End If
        dt.Dispose()

        Exit Function

Err_:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Function

    ''' <summary>
    ''' Returns the number of months for a period type of the current company from the Periodos
    ''' table, or 2 when no row matches.
    ''' </summary>
    Public Function MesesPeriodo(ByVal Periodo As String) As Integer
        On Error GoTo Err_

        MesesPeriodo = 2

        Dim sql As New SqlClient.SqlCommand("select * from Periodos where empresa=" & CodigoEmpresa & " and tipo=@tipo", db)
        ' A Nothing period is sent as an empty string, so the query simply finds no row and the
        ' default of 2 is returned.
        sql.Parameters.AddWithValue("@tipo", If(Periodo, ""))
        Dim da As New SqlClient.SqlDataAdapter(sql)
        Dim cb As SqlClient.SqlCommandBuilder = New SqlClient.SqlCommandBuilder(da)
        Dim dt As New DataTable
        da.Fill(dt)
        If dt.Rows.Count <> 0 Then
            ' Only Nothing is tested here, so a DBNull meses fails the conversion and jumps to
            ' Err_; after the message, Resume Next leaves the default 2 in place.
            If dt(0)("meses") IsNot Nothing Then MesesPeriodo = dt(0)("meses")
        End If
        dt.Dispose()

        Exit Function

Err_:
        MessageBox.Show(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Returns the ConsumoCalculado flag of ParametrosXML for the current company and the given
    ''' distributor, as a Long. It returns 0 when there is no row or the column is DBNull.
    ''' </summary>
    Public Function ConsumoCalculado(ByVal Distribuidora As Long) As Long
        On Error GoTo Err_

        Dim sql As New SqlClient.SqlCommand("Select ConsumoCalculado from ParametrosXML where empresa=" & CodigoEmpresa & " and Distribuidora=" & Distribuidora & "", db)
        Dim da As New SqlClient.SqlDataAdapter(sql)
        Dim cb As SqlClient.SqlCommandBuilder = New SqlClient.SqlCommandBuilder(da)
        Dim dt As New DataTable
        da.Fill(dt)
        If dt.Rows.Count <> 0 Then
            If Not IsDBNull(dt(0)("ConsumoCalculado")) Then
                ConsumoCalculado = CLng(dt(0)("ConsumoCalculado"))
            Else
                ConsumoCalculado = 0
            End If
        Else
            ConsumoCalculado = 0
        End If
        dt.Dispose()

        Exit Function

Err_:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Function

    ''' <summary>
    ''' Replaces the initial-readings row of one subscriber, using only the first row of dtDatos. It
    ''' deletes the existing row first and then inserts a fresh one through an adapter, so each
    ''' subscriber ends up with a single row for the company.
    ''' </summary>
    Private Sub GrabarLecturasIniciales(ByVal dtDatos As DataTable)
        On Error GoTo Err_

        Dim sql As New SqlClient.SqlCommand("delete from [lecturas iniciales] where empresa=" & CodigoEmpresa & " and codabonado=@codabonado", db)
        sql.Parameters.AddWithValue("@codabonado", dtDatos(0)("CodAbonado"))
        sql.ExecuteNonQuery()

        ' Runs after the delete, so it returns no rows; its purpose is to give the adapter the
        ' table schema, from which the SqlCommandBuilder generates the INSERT used by Update.
        sql = New SqlClient.SqlCommand("select * from [lecturas iniciales] where empresa=" & CodigoEmpresa & " and codabonado=@codabonado", db)
        sql.Parameters.AddWithValue("@codabonado", dtDatos(0)("CodAbonado"))
        Dim da As New SqlClient.SqlDataAdapter(sql)
        Dim cb As SqlClient.SqlCommandBuilder = New SqlClient.SqlCommandBuilder(da)
        Dim dt As New DataTable
        da.Fill(dt)

        Dim filaLectura As DataRow
        filaLectura = dt.NewRow()
        filaLectura("Empresa") = CodigoEmpresa
        filaLectura("codabonado") = dtDatos(0)("CodAbonado")
        ' FechaLectura is copied from the previous reading date; a DBNull source leaves the new
        ' row's date null.
        If dtDatos(0)("FechaLecturaAnt") IsNot Nothing Then
            filaLectura("FechaLectura") = dtDatos(0)("FechaLecturaAnt")
        End If

        ' Sets all eighteen period columns to zero first, so any period the source does not fill
        ' is stored as 0 rather than null; the maximeter columns are never overwritten below.
        For j As Long = 1 To 6
            filaLectura("ActivaP" & j) = 0
            filaLectura("ReactivaP" & j) = 0
            filaLectura("MaximetroP" & j) = 0
        Next

        ' Maps source to target names by period number; for example j = 3 copies P3ActivaAnterior
        ' to ActivaP3 and P3ReactivaAnterior to ReactivaP3.
        For j As Long = 1 To 6
            If dtDatos(0)("P" & j & "ActivaAnterior") IsNot Nothing Then filaLectura("ActivaP" & j) = dtDatos(0)("P" & j & "ActivaAnterior")
            If dtDatos(0)("P" & j & "ReactivaAnterior") IsNot Nothing Then filaLectura("ReactivaP" & j) = dtDatos(0)("P" & j & "ReactivaAnterior")
        Next

        dt.Rows.Add(filaLectura)
        ' The only row in the table is in the Added state, so Update sends exactly one INSERT.
        da.Update(dt)

        Exit Sub
Err_:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Runs on the worker thread; any exception from CargaGrid is reported here, so
    ''' RunWorkerCompleted still runs normally afterwards.
    ''' </summary>
    Private Sub CargarGridbg_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles CargarGridbg.DoWork
        Try
            CargaGrid()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Runs once the worker has finished. It shows the count left in conta, restores the controls
    ''' and then rebinds the grid so that the newly loaded data appears.
    ''' </summary>
    Private Sub CargarGridbg_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles CargarGridbg.RunWorkerCompleted
        lbConta.Text = conta
        Panel10.Visible = False
        activaBotones()
        gridDatos.Refresh()
        gridDatos.Rebind(True)
    End Sub

    Private Sub ImportaDefectobg_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles ImportaDefectobg.DoWork
        Try
            ImportaDefecto()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' After a default import, the source files are removed only if the import recorded no errors.
    ''' The import count is then reported and the form restored.
    ''' </summary>
    Private Sub ImportaDefectobg_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ImportaDefectobg.RunWorkerCompleted
        Try
            Dim bytes2 As Long = System.GC.GetTotalMemory(True)

            If erroresImportacion = False Then
                borrarFicheros()
            End If

            ' Builds the plural from the count: 1 gives "Importado 1 fichero", 3 gives "Importados
            ' 3 ficheros", and 0 gives "Importados 0 ficheros".
            MessageBox.Show("Importado" & IIf(numImportados <> 1, "s", "") & " " & numImportados & " fichero" & IIf(numImportados <> 1, "s", ""), "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            activaBotones()
            gridDatos.Refresh()
            Panel10.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub ImportaSeleccionbg_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles ImportaSeleccionbg.DoWork
        Try
            ImportaSeleccion()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same restore steps as after a grid load, but without Rebind.
    ''' </summary>
    Private Sub ImportaSeleccionbg_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ImportaSeleccionbg.RunWorkerCompleted
        lbConta.Text = conta
        Panel10.Visible = False
        activaBotones()
        gridDatos.Refresh()
    End Sub

    Private Sub ProcesaFicherobg_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles ProcesaFicherobg.DoWork
        Try
            ProcesaFicheroXML()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub ProcesaFicherobg_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ProcesaFicherobg.RunWorkerCompleted
        lbConta.Text = conta
        Panel10.Visible = False
        activaBotones()
        gridDatos.Refresh()
    End Sub

    ''' <summary>
    ''' Disables the same eleven controls that activaBotones enables, so that no second job can
    ''' start while a worker runs; both lists must be changed together.
    ''' </summary>
    Private Sub bloqueaBotones()
        btnFiltrar.Enabled = False
        btnImportaDefecto.Enabled = False
        btnImportaSeleccion.Enabled = False
        btnProcesar.Enabled = False
        gbFecha.Enabled = False
        gbTipo.Enabled = False
        gbTipoFactura.Enabled = False
        gbIncidencias.Enabled = False
        gbEstado.Enabled = False
        gbTipoIncidencia.Enabled = False
        btnBorrar.Enabled = False
    End Sub

    Private Sub activaBotones()
        btnFiltrar.Enabled = True
        btnImportaDefecto.Enabled = True
        btnImportaSeleccion.Enabled = True
        btnProcesar.Enabled = True
        gbFecha.Enabled = True
        gbTipo.Enabled = True
        gbTipoFactura.Enabled = True
        gbIncidencias.Enabled = True
        gbEstado.Enabled = True
        gbTipoIncidencia.Enabled = True
        btnBorrar.Enabled = True
    End Sub


    ''' <summary>
    ''' Deletes from FacturasXML the invoices behind the selected grid rows, after asking for
    ''' confirmation. Each row is keyed by company, invoice number and the issuer's REE code, with
    ''' the last two read by deserializing the row's Fichero XML. All of this, including the reload
    ''' through CargaGrid, runs on the UI thread.
    ''' </summary>
    Private Sub btnBorrar_Click(sender As System.Object, e As System.EventArgs) Handles btnBorrar.Click
        Dim numFac As String
        Dim CodEmisora As String
        Try
            accion = "Borrando..."
            lbCargando.Text = accion
            Panel10.Visible = True

            bloqueaBotones()
            ' Resets the shared import counter, although deletions themselves are counted in
            ' contadorTotal.
            numImportados = 0

            Dim contadorTotal As Integer = 0
            Dim contador As Integer = 0
            Dim fila As Object

            ' An empty data source only shows a warning; the controls are restored after the If.
            If gridDatos.DataSource.Rows.count <> 0 Then

                ' Counts the selected rows for the confirmation message and for the final report.
                For Each fila In gridDatos.SelectedRows
                    contadorTotal = contadorTotal + 1
                Next
                If MessageBox.Show("¿Desea eliminar " & contadorTotal & " ficheros?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    contador = contador + 1
                    lbCargando.Text = "Borrando: " & contador & " de " & contadorTotal & ""

                    Dim sql As SqlClient.SqlCommand
                    ' One command is built once and reused for every row; only the parameter
                    ' values change between rows.
                    sql = New SqlClient.SqlCommand("delete from FacturasXML where Empresa=@empresa and NumFactura = @numFac and codEmisora=@codEmisora", db)
                    sql.Parameters.Add("@numFac", SqlDbType.NVarChar)
                    sql.Parameters.Add("@codEmisora", SqlDbType.NVarChar)
                    sql.Parameters.Add("@empresa", SqlDbType.Int)

                    For f = 0 To (gridDatos.SelectedRows.Count - 1)
                        Dim myXML As New XmlHelper

                        Dim mensaje As New Facturacion.MensajeFacturacion

                        ' Each selected entry is used as an index into the data source rows, and
                        ' that row's Fichero text is deserialized into a MensajeFacturacion.
                        mensaje = myXML.Deserialize(New System.Xml.Serialization.XmlSerializer((New Facturacion.MensajeFacturacion).GetType), gridDatos.DataSource.rows(gridDatos.SelectedRows(f))("Fichero"))

                        ' A message with ATR invoices takes its key from the first FacturaATR;
                        ' otherwise it uses the first entry of OtrasFacturas. Any further invoices
                        ' in the same message are not read.
                        If Not mensaje.Facturas.FacturaATR Is Nothing Then
                            numFac = mensaje.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.NumeroFactura
                            CodEmisora = mensaje.Cabecera.CodigoREEEmpresaEmisora
                            sql.Parameters("@numFac").Value = numFac
                            sql.Parameters("@codEmisora").Value = CodEmisora
                            sql.Parameters("@empresa").Value = CodigoEmpresa
                        Else
                            numFac = mensaje.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.NumeroFactura
                            CodEmisora = mensaje.Cabecera.CodigoREEEmpresaEmisora
                            sql.Parameters("@numFac").Value = numFac
                            sql.Parameters("@codEmisora").Value = CodEmisora
                            sql.Parameters("@empresa").Value = CodigoEmpresa
                        End If

                        sql.ExecuteNonQuery()
                    Next
                Else
                    ' Answering No restores the form and leaves without deleting anything.
                    activaBotones()
                    Panel10.Visible = False
                    Exit Sub
                End If

                CargaGrid()
                lbConta.Text = conta
                ' Reports the number of selected rows, not the number of rows ExecuteNonQuery
                ' actually removed.
                MessageBox.Show("Eliminados " & contadorTotal & " ficheros", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                MessageBox.Show("No hay ficheros para borrar en el grid", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
            activaBotones()
            Panel10.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
            activaBotones()
            Panel10.Visible = False
        End Try
    End Sub

    Private Sub btnCodigo_Click(sender As Object, e As EventArgs) Handles btnCodigo.Click
        If tbCodigo.Text <> "" Then
            ' The text must convert to an Integer. Non-numeric input shows a warning and nothing is looked up.
            Dim codabonado As Integer
            Try
                ' The implicit conversion accepts text such as "12"; text such as "abc" raises
                ' InvalidCastException, which is caught below.
                codabonado = tbCodigo.Text
            Catch ex As InvalidCastException
                MessageBox.Show("Introduce un código de cliente.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End Try
            Dim sql As New SqlClient.SqlCommand("Select NombreAbonado from Abonados where empresa=" & CodigoEmpresa & " and CodAbonado=" & codabonado & "", db)
            Dim da As New SqlClient.SqlDataAdapter(sql)
            Dim cb As SqlClient.SqlCommandBuilder = New SqlClient.SqlCommandBuilder(da)
            Dim dt As New DataTable
            da.Fill(dt)

            If dt.Rows.Count > 0 Then
                ' Takes the name from the first matching subscriber.
                tbNombre.Text = dt.Rows(0)("NombreAbonado")
            Else
                tbNombre.Text = ""
                MessageBox.Show("No hay un cliente con este código.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
        Else
            MessageBox.Show("Introduce un código de cliente.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If

    End Sub

    Private Sub btnNombre_Click(sender As Object, e As EventArgs) Handles btnNombre.Click
        ' The name must match exactly; when several subscribers share the name, the code of the
        ' first row returned is shown.
        If tbNombre.Text <> "" Then
            Dim nombreabonado As String = tbNombre.Text
            Dim sql As New SqlClient.SqlCommand("Select codAbonado from Abonados where empresa=" & CodigoEmpresa & " and NombreAbonado=@nombre", db)
            sql.Parameters.AddWithValue("@nombre", nombreabonado)
            Dim da As New SqlClient.SqlDataAdapter(sql)
            Dim cb As SqlClient.SqlCommandBuilder = New SqlClient.SqlCommandBuilder(da)
            Dim dt As New DataTable
            da.Fill(dt)

            If dt.Rows.Count > 0 Then
                tbCodigo.Text = dt.Rows(0)("codAbonado")
            Else
                tbCodigo.Text = ""
                MessageBox.Show("No hay un cliente con este nombre.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
        Else
            MessageBox.Show("Introduce un nombre de cliente.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    ''' <summary>
    ''' A valid date is rewritten as dd/MM/yyyy and copied to dtDesde. Invalid text keeps the focus,
    ''' with its text selected for correction. Empty text sets the picker to 1 January 1753, the
    ''' lowest SQL Server datetime value, so the lower bound no longer excludes anything.
    ''' </summary>
    Private Sub txtFechaDesde_LostFocus(sender As Object, e As System.EventArgs) Handles txtFechaDesde.LostFocus
        Try
            If txtFechaDesde.Text <> "" Then
                If IsDate(txtFechaDesde.Text) = True Then
                    Dim fecha As Date = DateTime.Parse(txtFechaDesde.Text)
                    txtFechaDesde.Text = Format(fecha, "dd/MM/yyyy")
                    dtDesde.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    txtFechaDesde.Focus()
                    txtFechaDesde.SelectionStart = 0
                    txtFechaDesde.SelectionLength = txtFechaDesde.Text.Length
                End If
            Else
                ' The string reads as 1 January whether the culture parses dd/MM or MM/dd.
                dtDesde.Value = "01/01/1753"
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' When the picker closes, its date is written back to the text box in dd/MM/yyyy, and the
    ''' focus moves on to the upper date.
    ''' </summary>
    Private Sub dtpFechaDesde_CloseUp(sender As Object, e As EventArgs) Handles dtDesde.CloseUp
        Try
            txtFechaDesde.Text = Format(DateTime.Parse(dtDesde.Value), "dd/MM/yyyy")
            txtFechaHasta.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same rules as the lower date, but empty text sets dtHasta to the current date and time.
    ''' </summary>
    Private Sub txtFechaHasta_LostFocus(sender As Object, e As System.EventArgs) Handles txtFechaHasta.LostFocus
        Try
            If txtFechaHasta.Text <> "" Then
                If IsDate(txtFechaHasta.Text) = True Then
                    Dim fecha As Date = DateTime.Parse(txtFechaHasta.Text)
                    txtFechaHasta.Text = Format(fecha, "dd/MM/yyyy")
                    dtHasta.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    txtFechaHasta.Focus()
                    txtFechaHasta.SelectionStart = 0
                    txtFechaHasta.SelectionLength = txtFechaHasta.Text.Length
                End If
            Else
                dtHasta.Value = DateTime.Now
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the chosen upper date back to the text box; the focus stays on txtFechaHasta.
    ''' </summary>
    Private Sub dtHasta_CloseUp(sender As Object, e As EventArgs) Handles dtHasta.CloseUp
        Try
            txtFechaHasta.Text = Format(DateTime.Parse(dtHasta.Value), "dd/MM/yyyy")
            txtFechaHasta.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same validation for the tbHasta and tpHasta pair: empty text sets tpHasta to now, and
    ''' invalid text keeps the focus.
    ''' </summary>
    Private Sub tbHasta_LostFocus(sender As Object, e As System.EventArgs) Handles tbHasta.LostFocus
        Try
            If tbHasta.Text <> "" Then
                If IsDate(tbHasta.Text) = True Then
                    Dim fecha As Date = DateTime.Parse(tbHasta.Text)
                    tbHasta.Text = Format(fecha, "dd/MM/yyyy")
                    tpHasta.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    tbHasta.Focus()
                    tbHasta.SelectionStart = 0
                    tbHasta.SelectionLength = tbHasta.Text.Length
                End If
            Else
                tpHasta.Value = DateTime.Now
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class
