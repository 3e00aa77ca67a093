' Runs the form's long operations (grid loading, default and selected imports, XML processing) on
' BackgroundWorker components, and also holds small helpers that read per-company settings,
' rewrite a subscriber's initial readings, delete selected invoices and look up a client name.
' Every start path shown disables the shared set of controls with bloqueaBotones and shows Panel10
' with a status text, and each RunWorkerCompleted handler undoes this with activaBotones, hides
' the panel and refreshes gridDatos. Work and results pass through form fields such as accion,
' conta, numImportados and cbTipoFacturaText. All database access goes through the shared
' connection db and usually filters by Datos.CodigoEmpresa.
Imports System.Data.SqlClient

Partial Public Class FacturasXml_GAS
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Sets up the status panel, then starts ProcesaFicherobg; its RunWorkerCompleted handler
    ''' restores the controls.
    ''' </summary>
    Private Sub btnProcesar_Click(sender As System.Object, e As System.EventArgs) Handles btnProcesar.Click
        Try

            accion = "Procesando..."
            lbCargando.Text = accion
            Panel10.Visible = True
            ' The combo text is copied into a field on the UI thread before the worker is started.
            cbTipoFacturaText = cbTipoFactura.Text
            setCodIncidencia()
            ' Controls are disabled before RunWorkerAsync, so btnProcesar cannot be clicked again
            ' while the worker is busy; RunWorkerAsync throws if the worker is already running.
            bloqueaBotones()
            ProcesaFicherobg.RunWorkerAsync()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the NoGrabarLectura flag from ParametrosNetXML for the company, or 0 when no row
    ''' exists or the column is NULL.
    ''' </summary>
    Function NoGrabarLectura(ByVal Empresa As Integer) As Integer
        ' On any error the handler shows the message and Resume Next continues with the following
        ' statement. If Fill fails, the table stays empty and the function returns its 0 default.
        On Error GoTo L0

        NoGrabarLectura = 0
        Dim cdKWH As New SqlCommand("select NoGrabarLectura from ParametrosNetXML where empresa=" & Empresa & "", db)
        Dim daKWH As New SqlDataAdapter(cdKWH)
        Dim cbKWH As SqlCommandBuilder = New SqlCommandBuilder(daKWH)
        Dim dtKWH As New DataTable
        daKWH.Fill(dtKWH)
        If dtKWH.Rows.Count <> 0 Then
            If dtKWH.Rows(0).Item("NoGRabarLectura") IsNot Nothing AndAlso dtKWH.Rows(0).Item("NoGRabarLectura") IsNot DBNull.Value Then
                NoGrabarLectura = dtKWH.Rows(0).Item("NoGRabarLectura")
            End If
        End If
        dtKWH.Dispose()
        Exit Function
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Function

    ''' <summary>
    ''' Same pattern as NoGrabarLectura, reading the AltasDirectas column; the default is 0 when
    ''' there is no row or the value is NULL.
    ''' </summary>
    Function AltasDirectas(ByVal Empresa As Integer) As Integer
        On Error GoTo L0

        AltasDirectas = 0
        Dim cdKWH As New SqlCommand("select AltasDirectas from ParametrosNetXML where empresa=" & Empresa & "", db)
        Dim daKWH As New SqlDataAdapter(cdKWH)
        Dim cbKWH As SqlCommandBuilder = New SqlCommandBuilder(daKWH)
        Dim dtKWH As New DataTable
        daKWH.Fill(dtKWH)
        If dtKWH.Rows.Count <> 0 Then
            If dtKWH.Rows(0).Item("AltasDirectas") IsNot Nothing AndAlso dtKWH.Rows(0).Item("AltasDirectas") IsNot DBNull.Value Then
                AltasDirectas = dtKWH.Rows(0).Item("AltasDirectas")
            End If
        End If
        dtKWH.Dispose()
        Exit Function
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Function

    ''' <summary>
    ''' Same pattern, reading NoCompararFecha for the company; the default is 0.
    ''' </summary>
    Function NoCompararFecha(ByVal Empresa As Integer) As Integer
        On Error GoTo L0

        NoCompararFecha = 0
        Dim cdKWH As New SqlCommand("select NoCompararFecha from ParametrosNetXML where empresa=" & Empresa & "", db)
        Dim daKWH As New SqlDataAdapter(cdKWH)
        Dim cbKWH As SqlCommandBuilder = New SqlCommandBuilder(daKWH)
        Dim dtKWH As New DataTable
        daKWH.Fill(dtKWH)
        If dtKWH.Rows.Count <> 0 Then
            If dtKWH.Rows(0).Item("NoCompararFecha") IsNot Nothing AndAlso dtKWH.Rows(0).Item("NoCompararFecha") IsNot DBNull.Value Then
                NoCompararFecha = dtKWH.Rows(0).Item("NoCompararFecha")
            End If
        End If
        dtKWH.Dispose()
        Exit Function
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Function

    ''' <summary>
    ''' Reads CrearContador with a default of 0. Only Nothing is checked here, so a NULL column
    ''' fails the conversion, and this handler resumes without a message, which leaves the 0.
    ''' </summary>
    Function CrearContador(ByVal Empresa As Integer) As Integer
        On Error GoTo L0

        CrearContador = 0
        Dim cdKWH As New SqlCommand("select CrearContador from ParametrosNetXML where empresa=" & Empresa & "", db)
        Dim daKWH As New SqlDataAdapter(cdKWH)
        Dim cbKWH As SqlCommandBuilder = New SqlCommandBuilder(daKWH)
        Dim dtKWH As New DataTable
        daKWH.Fill(dtKWH)
        If dtKWH.Rows.Count <> 0 Then
            If dtKWH.Rows(0).Item("CrearContador") IsNot Nothing Then
                CrearContador = dtKWH.Rows(0).Item("CrearContador")
            End If
        End If
        dtKWH.Dispose()
        Exit Function
L0:
        Resume Next
    End Function

    ''' <summary>
    ''' Same pattern, reading NoCompararLectura; the default is 0 when the row or value is missing.
    ''' </summary>
    Function NoCompararLectura(ByVal Empresa As Integer) As Integer

        On Error GoTo L0
        NoCompararLectura = 0
        Dim cdKWH As New SqlCommand("select NoCompararLectura from ParametrosNetXML where empresa=" & Empresa & "", db)
        Dim daKWH As New SqlDataAdapter(cdKWH)
        Dim cbKWH As SqlCommandBuilder = New SqlCommandBuilder(daKWH)
        Dim dtKWH As New DataTable
        daKWH.Fill(dtKWH)
        If dtKWH.Rows.Count <> 0 Then
            If dtKWH.Rows(0).Item("NoCompararLectura") IsNot Nothing AndAlso dtKWH.Rows(0).Item("NoCompararLectura") IsNot DBNull.Value Then
                NoCompararLectura = dtKWH.Rows(0).Item("NoCompararLectura")
            End If
        End If
        dtKWH.Dispose()
        Exit Function
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Function

    ''' <summary>
    ''' Returns the number of months for a period type from Periodos. It falls back to 2 when no row
    ''' matches, or when the meses conversion fails (the handler shows the error and resumes).
    ''' </summary>
    Function MesesPeriodo(ByVal Periodo As String) As Integer
        On Error GoTo L0

        MesesPeriodo = 2
        Dim cdKWH As New SqlCommand("select * from Periodos where empresa=" & Datos.CodigoEmpresa & " and tipo=@tipo", db)
        ' A Nothing period is sent as an empty string, because AddWithValue cannot take Nothing as
        ' a value.
        cdKWH.Parameters.AddWithValue("@tipo", If(Periodo, ""))
        Dim daKWH As New SqlDataAdapter(cdKWH)
        Dim cbKWH As SqlCommandBuilder = New SqlCommandBuilder(daKWH)
        Dim dtKWH As New DataTable
        daKWH.Fill(dtKWH)
        If dtKWH.Rows.Count <> 0 Then
            If dtKWH.Rows(0).Item("meses") IsNot Nothing Then
                MesesPeriodo = dtKWH.Rows(0).Item("meses")
            End If
        End If
        dtKWH.Dispose()
        Exit Function
L0:
        MessageBox.Show(Err.Description)
        Resume Next

    End Function

    ''' <summary>
    ''' Reads ConsumoCalculado from ParametrosXML by company and distributor. Both a missing row and
    ''' a NULL value give 0, because each branch assigns the result explicitly.
    ''' </summary>
    Function ConsumoCalculado(ByVal Distribuidora As Long) As Long
        On Error GoTo L0

        Dim cdKWH As New SqlCommand("Select ConsumoCalculado from ParametrosXML where empresa=" & Datos.CodigoEmpresa & " and Distribuidora=" & Distribuidora & "", db)
        Dim daKWH As New SqlDataAdapter(cdKWH)
        Dim cbKWH As SqlCommandBuilder = New SqlCommandBuilder(daKWH)
        Dim dtKWH As New DataTable
        daKWH.Fill(dtKWH)
        If dtKWH.Rows.Count <> 0 Then
            If Not IsDBNull(dtKWH.Rows(0).Item("ConsumoCalculado")) Then
                ConsumoCalculado = dtKWH.Rows(0).Item("ConsumoCalculado")
            Else
                ConsumoCalculado = 0
            End If
        Else
            ConsumoCalculado = 0
        End If
        dtKWH.Dispose()
        Exit Function
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Function

    ''' <summary>
    ''' Replaces the stored initial readings of the subscriber in the first row of dtDatos with a
    ''' single new row. Only Rows(0) is read.
    ''' </summary>
    Private Sub GrabarLecturasIniciales(ByVal dtDatos As DataTable)
        On Error GoTo L0
        Dim i As Long
        ' The existing rows are deleted first, so the insert below leaves exactly one row per
        ' company and subscriber.
        Dim cmd = New SqlCommand("delete from [lecturas iniciales] where empresa=" & Datos.CodigoEmpresa & " and codabonado=" & dtDatos.Rows(0).Item("CodAbonado") & "", db)
        cmd.ExecuteNonQuery()

        ' After the delete this select returns no rows. It is run to give dt the table schema and
        ' to let the SqlCommandBuilder generate the INSERT used by da.Update.
        cmd = New SqlCommand("select * from [lecturas iniciales] where empresa=" & Datos.CodigoEmpresa & " and codabonado=" & dtDatos.Rows(0).Item("CodAbonado") & "", db)
        Dim da As New SqlDataAdapter(cmd)
        Dim cb As SqlCommandBuilder = New SqlCommandBuilder(da)
        Dim dt As New DataTable
        da.Fill(dt)
        Dim dr As DataRow = dt.NewRow
        dr("Empresa") = Datos.CodigoEmpresa
        dr("codabonado") = dtDatos.Rows(0).Item("CodAbonado")
        If dtDatos.Rows(0).Item("FechaLecturaAnt") IsNot Nothing Then
            dr("FechaLectura") = dtDatos.Rows(0).Item("FechaLecturaAnt")
        End If
        ' All six period columns start at 0, so any column not overwritten below is stored as 0
        ' and not NULL.
        For i = 1 To 6
            dr("ActivaP" & i) = 0
        Next
        ' Copies each previous reading into its period column. For example, when i = 3,
        ' P3ActivaAnterior is written to ActivaP3.
        For i = 1 To 6
            If dtDatos.Rows(0).Item("P" & i & "ActivaAnterior") IsNot Nothing Then
                dr("ActivaP" & i) = dtDatos.Rows(0).Item("P" & i & "ActivaAnterior")
            End If
        Next
        dt.Rows.Add(dr)
        da.Update(dt)
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub CargarGridbg_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles CargarGridbg.DoWork
        Try
            CargaGrid()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the row count left in conta by CargaGrid, restores the controls and rebinds the grid
    ''' to the reloaded data.
    ''' </summary>
    Private Sub CargarGridbg_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles CargarGridbg.RunWorkerCompleted
        lbConta.Text = conta
        Panel10.Visible = False
        activaBotones()
        gridDatos.Refresh()
        gridDatos.Rebind(True)
    End Sub

    Private Sub ImportaDefectobg_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles ImportaDefectobg.DoWork
        Try
            ImportaDefecto()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub ImportaDefectobg_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ImportaDefectobg.RunWorkerCompleted
        ' Forces a full garbage collection before borrarFicheros runs and the summary is shown.
        GC.GetTotalMemory(True)
        borrarFicheros()
        ' Pluralises from numImportados: 1 gives "Importado 1 fichero", and 3 gives "Importados 3
        ' ficheros", as does 0 with "0 ficheros".
        MessageBox.Show("Importado" & IIf(numImportados <> 1, "s", "") & " " & numImportados & " fichero" & IIf(numImportados <> 1, "s", ""), "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        activaBotones()
        gridDatos.Refresh()
        Panel10.Visible = False
    End Sub
    Private Sub ImportaSeleccionbg_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles ImportaSeleccionbg.DoWork
        Try
            ImportaSeleccion()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same completion steps as the grid load, without the rebind.
    ''' </summary>
    Private Sub ImportaSeleccionbg_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ImportaSeleccionbg.RunWorkerCompleted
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
    ''' <summary>
    ''' Restores the UI after ProcesaFicheroXML, showing the count in conta.
    ''' </summary>
    Private Sub ProcesaFicherobg_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ProcesaFicherobg.RunWorkerCompleted
        lbConta.Text = conta
        Panel10.Visible = False
        activaBotones()
        gridDatos.Refresh()
    End Sub

    ''' <summary>
    ''' Must disable exactly the controls that activaBotones re-enables, so that every completion
    ''' handler leaves the form as it was before the operation.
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
    ''' Deletes the invoices of the selected grid rows from FacturasXML after the user confirms,
    ''' then reloads the grid synchronously and shows the new count.
    ''' </summary>
    Private Sub btnBorrar_Click(sender As System.Object, e As System.EventArgs) Handles btnBorrar.Click
        Try
            accion = "Borrando..."
            lbCargando.Text = accion
            Panel10.Visible = True
            bloqueaBotones()
            numImportados = 0
            Dim contador As Integer = 0
            Dim contador2 As Integer = 0
            Dim i As Integer
            If gridDatos.DataSource.Rows.count <> 0 Then
                ' Counts the selected rows for the confirmation text and the final message.
                For Each filaSeleccionada As Object In gridDatos.SelectedRows
                    contador += 1
                Next
                If MessageBox.Show("¿Desea eliminar " & contador & " ficheros?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    ' The progress label is set once, before the loop, so it reads "Borrando: 1 de
                    ' N".
                    contador2 += 1
                    lbCargando.Text = "Borrando: " & contador2 & " de " & contador & ""
                    ' One parameterized command is built once and reused; only its parameter
                    ' values change for each row. A row is identified by company, invoice number,
                    ' issuer code and PseudoFactura.
                    Dim cmdFac As New SqlCommand("delete from FacturasXML where Empresa=@empresa and NumFactura = @numFac and codEmisora=@codEmisora and PseudoFactura=@Pseudofactura", db)
                    cmdFac.Parameters.Add("@numFac", SqlDbType.NVarChar)
                    cmdFac.Parameters.Add("@codEmisora", SqlDbType.NVarChar)
                    cmdFac.Parameters.Add("@empresa", SqlDbType.Int)
                    cmdFac.Parameters.Add("@PseudoFactura", SqlDbType.NVarChar)
                    For i = 0 To gridDatos.SelectedRows.Count - 1
                        ' Each entry of SelectedRows is used as the row index into the grid's data
                        ' source.
                        Dim numFac As Object = gridDatos.DataSource.rows(gridDatos.SelectedRows(i)).item("NumFactura")
                        Dim PseudoFac As String
                        ' If PseudoFactura cannot be read as a string (for example, a DBNull
                        ' value), it is sent as an empty string.
                        Try
                            PseudoFac = gridDatos.DataSource.rows(gridDatos.SelectedRows(i)).item("PseudoFactura")
                        Catch ex As Exception
                            PseudoFac = ""
                        End Try
                        Dim codEmisora As Object = gridDatos.DataSource.rows(gridDatos.SelectedRows(i)).item("CodEmisora")

                        cmdFac.Parameters("@numFac").Value = numFac
                        cmdFac.Parameters("@codEmisora").Value = codEmisora
                        cmdFac.Parameters("@empresa").Value = Datos.CodigoEmpresa
                        cmdFac.Parameters("@PseudoFactura").Value = PseudoFac

                        cmdFac.ExecuteNonQuery()
                    Next
                Else
                    activaBotones()
                    Panel10.Visible = False
                    Exit Sub
                End If
                ' CargaGrid runs on the UI thread here and not through CargarGridbg, so conta is
                ' already updated on the next line.
                CargaGrid()
                lbConta.Text = conta
                MessageBox.Show("Eliminados " & contador & " ficheros", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                MessageBox.Show("No hay ficheros para borrar en el grid", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
            activaBotones()
            Panel10.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
            activaBotones()
            Panel10.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Looks up a client's name by its numeric code and shows it in tbNombre, or clears the name
    ''' and warns when no client matches.
    ''' </summary>
    Private Sub btnCodigo_Click(sender As System.Object, e As System.EventArgs) Handles btnCodigo.Click
        If tbCodigo.Text <> "" Then
            Dim codigo As Integer
            Try
                ' Non-numeric text makes CInt throw InvalidCastException, which shows the same
                ' prompt as an empty box. Text such as "12" gives code 12.
                codigo = CInt(tbCodigo.Text)
            Catch ex As InvalidCastException
                MessageBox.Show("Introduce un código de cliente.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End Try
            ' The code is concatenated only after it has been converted to Integer, so only digits
            ' reach the SQL text.
            Dim cmdCliente As New SqlCommand("Select NombreAbonado from Abonados where empresa=" & Datos.CodigoEmpresa & " and CodAbonado=" & codigo & "", db)
            Dim daCliente As New SqlDataAdapter(cmdCliente)
            Dim cbCliente As SqlCommandBuilder = New SqlCommandBuilder(daCliente)
            Dim dtCliente As New DataTable
            daCliente.Fill(dtCliente)
            If dtCliente.Rows.Count > 0 Then
                tbNombre.Text = dtCliente.Rows(0)("NombreAbonado")
            Else
                tbNombre.Text = ""
                MessageBox.Show("No hay un cliente con este código.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
        Else
            MessageBox.Show("Introduce un código de cliente.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End If
    End Sub
End Class
