' Manages the invoice-file screen's background jobs and reads the per-company settings those jobs
' use. A button handler locks the controls and starts a BackgroundWorker. Its DoWork calls a
' grid-load, import or processing routine. Its RunWorkerCompleted, on the UI thread, copies the
' conta counter to lbConta, hides Panel10 and unlocks the controls. Small functions read a single
' setting from ParametrosNetXML, Periodos or ParametrosXML for a company, returning a fixed
' default when no row matches. They all share the db connection and the CodigoEmpresa, accion,
' conta and numImportados fields.
Imports System.Data
Imports System.Data.SqlClient
Imports Ionic
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports C1.Win.C1TrueDBGrid
Imports System.Net.WebRequestMethods

Partial Public Class FacturasXml_2017_GAS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts the processing job. The label, panel and control lock are set up first, so the UI
    ''' shows the busy state before the worker runs.
    ''' </summary>
    Private Sub btnProcesar_Click(sender As Object, e As EventArgs) Handles btnProcesar.Click
        Try
            accion = "Procesando..."
            lbCargando.Text = accion
            Panel10.Visible = True
            ' Copies the combo text into a field while still on the UI thread, so the value is
            ' fixed before the background work begins.
            cbTipoFacturaText = cbTipoFactura.Text
            setCodIncidencia()
            ' Disabling btnProcesar here stops a second click from calling RunWorkerAsync on a
            ' worker that is still busy; that call would throw and land in the Catch below.
            Call bloqueaBotones()

            ProcesaFicherobg.RunWorkerAsync()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the NoGrabarLectura flag for the given company, or 0 when there is no row or the
    ''' column is DBNull.
    ''' </summary>
    Function NoGrabarLectura(ByVal Empresa As Integer) As Integer
        ' On any error the handler at L0 shows the message and resumes at the next statement. If
        ' Fill fails, dt stays empty, the row check is skipped and the default 0 is returned.
        On Error GoTo L0
        NoGrabarLectura = 0
        Dim consulta As SqlCommand
        consulta = New SqlCommand("select NoGrabarLectura from ParametrosNetXML where empresa=" & Empresa & "", db)
        Dim da As SqlDataAdapter = New SqlDataAdapter(consulta)
        Dim cb As SqlCommandBuilder = New SqlCommandBuilder(da)
        Dim dt As New DataTable()
        da.Fill(dt)
        If dt.Rows.Count <> 0 Then
            ' Only the first matching row is read; any further rows for the same company are
            ' ignored.
            If dt(0).item("NoGRabarLectura") IsNot Nothing AndAlso dt(0).item("NoGRabarLectura") IsNot DBNull.Value Then NoGrabarLectura = dt(0).item("NoGRabarLectura")
        End If
        dt.Dispose()
        Exit Function
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Function

    ''' <summary>
    ''' Same pattern as NoGrabarLectura, reading the AltasDirectas column; defaults to 0.
    ''' </summary>
    Function AltasDirectas(ByVal Empresa As Integer) As Integer
        On Error GoTo L0
        AltasDirectas = 0
        Dim consulta As SqlCommand
        consulta = New SqlCommand("select AltasDirectas from ParametrosNetXML where empresa=" & Empresa & "", db)
        Dim da As SqlDataAdapter = New SqlDataAdapter(consulta)
        Dim cb As SqlCommandBuilder = New SqlCommandBuilder(da)
        Dim dt As New DataTable()
        da.Fill(dt)
        If dt.Rows.Count <> 0 Then
            If dt(0).item("AltasDirectas") IsNot Nothing AndAlso dt(0).item("AltasDirectas") IsNot DBNull.Value Then AltasDirectas = dt(0).item("AltasDirectas")
        End If
        dt.Dispose()
        Exit Function
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Function

    ''' <summary>
    ''' Same pattern, reading NoCompararFecha; defaults to 0 when there is no row or the value is
    ''' DBNull.
    ''' </summary>
    Function NoCompararFecha(ByVal Empresa As Integer) As Integer
        On Error GoTo L0
        NoCompararFecha = 0
        Dim consulta As SqlCommand
        consulta = New SqlCommand("select NoCompararFecha from ParametrosNetXML where empresa=" & Empresa & "", db)
        Dim da As SqlDataAdapter = New SqlDataAdapter(consulta)
        Dim cb As SqlCommandBuilder = New SqlCommandBuilder(da)
        Dim dt As New DataTable()
        da.Fill(dt)
        If dt.Rows.Count <> 0 Then
            If dt(0).item("NoCompararFecha") IsNot Nothing AndAlso dt(0).item("NoCompararFecha") IsNot DBNull.Value Then NoCompararFecha = dt(0).item("NoCompararFecha")
        End If
        dt.Dispose()
        Exit Function
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Function

    ''' <summary>
    ''' Reads CrearContador with default 0. Unlike its siblings, it has no DBNull test, and its
    ''' error handler shows no message.
    ''' </summary>
    Function CrearContador(ByVal Empresa As Integer) As Integer
        On Error GoTo L0
        CrearContador = 0
        Dim consulta As SqlCommand
        consulta = New SqlCommand("select CrearContador from ParametrosNetXML where empresa=" & Empresa & "", db)
        Dim da As SqlDataAdapter = New SqlDataAdapter(consulta)
        Dim cb As SqlCommandBuilder = New SqlCommandBuilder(da)
        Dim dt As New DataTable()
        da.Fill(dt)
        If dt.Rows.Count <> 0 Then
            If dt(0).item("CrearContador") IsNot Nothing Then CrearContador = dt(0).item("CrearContador")
        End If
        dt.Dispose()
        Exit Function
L0:

        ' Errors are skipped silently and execution continues after the failing statement.
        Resume Next
    End Function

    ''' <summary>
    ''' Same pattern, reading NoCompararLectura; defaults to 0.
    ''' </summary>
    Function NoCompararLectura(ByVal Empresa As Integer) As Integer
        On Error GoTo L0
        NoCompararLectura = 0
        Dim consulta As SqlCommand
        consulta = New SqlCommand("select NoCompararLectura from ParametrosNetXML where empresa=" & Empresa & "", db)
        Dim da As SqlDataAdapter = New SqlDataAdapter(consulta)
        Dim cb As SqlCommandBuilder = New SqlCommandBuilder(da)
        Dim dt As New DataTable()
        da.Fill(dt)
        If dt.Rows.Count <> 0 Then
            If dt(0).item("NoCompararLectura") IsNot Nothing AndAlso dt(0).item("NoCompararLectura") IsNot DBNull.Value Then NoCompararLectura = dt(0).item("NoCompararLectura")
        End If
        dt.Dispose()
        Exit Function
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Function

    ''' <summary>
    ''' Returns the meses value of the Periodos row whose tipo equals Periodo, for the company in
    ''' CodigoEmpresa rather than a parameter.
    ''' </summary>
    Function MesesPeriodo(ByVal Periodo As String) As Integer
        On Error GoTo L0
        ' Default of 2 is kept when no Periodos row matches, for example an unknown tipo.
        MesesPeriodo = 2
        Dim consulta As SqlCommand
        consulta = New SqlCommand("select * from Periodos where empresa=@empresa and tipo=@tipo", db)
        consulta.Parameters.AddWithValue("@empresa", CodigoEmpresa)
        ' A Nothing Periodo is sent as an empty string, because AddWithValue cannot infer a type
        ' from Nothing.
        consulta.Parameters.AddWithValue("@tipo", If(Periodo, ""))
        Dim da As SqlDataAdapter = New SqlDataAdapter(consulta)
        Dim cb As SqlCommandBuilder = New SqlCommandBuilder(da)
        Dim dt As New DataTable()
        da.Fill(dt)
        If dt.Rows.Count <> 0 Then
            If dt(0).item("meses") IsNot Nothing Then MesesPeriodo = dt(0).item("meses")
        End If
        dt.Dispose()
        Exit Function
L0:
        MessageBox.Show(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Returns ConsumoCalculado from ParametrosXML for the current company and the given
    ''' distributor. Both a missing row and a DBNull value give 0.
    ''' </summary>
    Function ConsumoCalculado(ByVal Distribuidora As Long) As Long
        On Error GoTo L0
        Dim consulta As SqlCommand
        consulta = New SqlCommand("Select ConsumoCalculado from ParametrosXML where empresa=@empresa and Distribuidora=" & Distribuidora & "", db)
        consulta.Parameters.AddWithValue("@empresa", CodigoEmpresa)
        Dim da As SqlDataAdapter = New SqlDataAdapter(consulta)
        Dim cb As SqlCommandBuilder = New SqlCommandBuilder(da)
        Dim dt As New DataTable()
        da.Fill(dt)
        If dt.Rows.Count <> 0 Then
            If IsDBNull(dt(0).item("ConsumoCalculado")) = False Then
                ConsumoCalculado = dt(0).item("ConsumoCalculado")
            Else
                ConsumoCalculado = 0
            End If
        Else
            ConsumoCalculado = 0
        End If
        dt.Dispose()
        Exit Function
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Function

    ''' <summary>
    ''' Replaces the initial-readings row of the subscriber in the first row of dtDatos. Any
    ''' existing rows are deleted, then one new row is inserted through the adapter.
    ''' </summary>
    Private Sub GrabarLecturasIniciales(ByVal dtDatos As DataTable)
        On Error GoTo L0
        Dim Periodo As Long
        Dim consulta As SqlCommand

        ' Deleting first guarantees at most one row per company and subscriber after this call.
        consulta = New SqlCommand("delete from [lecturas iniciales] where empresa=@empresa and codabonado=@codabonado", db)
        consulta.Parameters.AddWithValue("@empresa", CodigoEmpresa)
        consulta.Parameters.AddWithValue("@codabonado", dtDatos(0).item("CodAbonado"))
        consulta.ExecuteNonQuery()

        ' After the delete this select returns no rows. It only loads the table schema, so NewRow
        ' has the right columns.
        consulta = New SqlCommand("select * from [lecturas iniciales] where empresa=@empresa and codabonado=@codabonado", db)
        consulta.Parameters.AddWithValue("@empresa", CodigoEmpresa)
        consulta.Parameters.AddWithValue("@codabonado", dtDatos(0).item("CodAbonado"))
        Dim da As SqlDataAdapter = New SqlDataAdapter(consulta)
        ' The command builder generates the INSERT that da.Update runs for the added row.
        Dim cb As SqlCommandBuilder = New SqlCommandBuilder(da)
        Dim dt As New DataTable()
        da.Fill(dt)
        Dim row As DataRow = dt.NewRow()
        row("Empresa") = CodigoEmpresa
        row("codabonado") = dtDatos(0).item("CodAbonado")
        If dtDatos(0).item("FechaLecturaAnt") IsNot Nothing Then row("FechaLectura") = dtDatos(0).item("FechaLecturaAnt")
        ' Each of ActivaP1..ActivaP6 starts at 0, so a period whose source column is Nothing still
        ' gets a value.
        For Periodo = 1 To 6
           row("ActivaP" & Periodo & "") = 0
        Next

        For Periodo = 1 To 6
            ' Copies P<n>ActivaAnterior into ActivaP<n>. For example, P3ActivaAnterior = 150 gives
            ' ActivaP3 = 150.
            If dtDatos(0).item("P" & Periodo & "ActivaAnterior") IsNot Nothing Then row("ActivaP" & Periodo & "") = dtDatos(0).item("P" & Periodo & "ActivaAnterior")
        Next
        dt.Rows.Add(row)
        ' Update sends the single row in Added state as an INSERT.
        da.Update(dt)
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Runs CargaGrid on the worker thread; an exception is only reported, and the completed
    ''' handler still runs.
    ''' </summary>
    Private Sub CargarGridbg_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles CargarGridbg.DoWork
        Try

            Call CargaGrid()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread once loading ends, whether or not it succeeded.
    ''' </summary>
    Private Sub CargarGridbg_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles CargarGridbg.RunWorkerCompleted
        lbConta.Text = conta
        Panel10.Visible = False
        activaBotones()
        gridDatos.Refresh()
        ' Rebind(True) makes the grid pick up the data source filled by CargaGrid; the other
        ' completion handlers only call Refresh.
        gridDatos.Rebind(True)
    End Sub


    ''' <summary>
    ''' Runs ImportaDefecto in the background; exceptions are shown and the completed handler still
    ''' runs.
    ''' </summary>
    Private Sub ImportaDefectobg_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles ImportaDefectobg.DoWork

        Try
            Call ImportaDefecto()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub ImportaDefectobg_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ImportaDefectobg.RunWorkerCompleted
        ' Passing True forces a full garbage collection before the result is reported.
        GC.GetTotalMemory(True)
        ' Files are deleted only when the import flagged no errors.
        If erroresImportacion = False Then Call borrarFicheros()

        ' Pluralises by count: 1 gives "Importado 1 fichero", 3 gives "Importados 3 ficheros", and
        ' 0 also takes the plural form.
        MessageBox.Show("Importado" & IIf(numImportados <> 1, "s", "") & " " & numImportados & " fichero" & IIf(numImportados <> 1, "s", ""), "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        activaBotones()
        gridDatos.Refresh()
        Panel10.Visible = False
    End Sub

    ''' <summary>
    ''' Runs ImportaSeleccion in the background with the same error reporting as the other workers.
    ''' </summary>
    Private Sub ImportaSeleccionbg_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles ImportaSeleccionbg.DoWork
        Try

            Call ImportaSeleccion()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the updated counter and restores the controls after the selected-file import.
    ''' </summary>
    Private Sub ImportaSeleccionbg_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ImportaSeleccionbg.RunWorkerCompleted
        lbConta.Text = conta
        Panel10.Visible = False
        activaBotones()
        gridDatos.Refresh()
    End Sub

    ''' <summary>
    ''' Runs ProcesaFicheroXML in the background after btnProcesar_Click has prepared the UI state.
    ''' </summary>
    Private Sub ProcesaFicherobg_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles ProcesaFicherobg.DoWork
        Try

            Call ProcesaFicheroXML()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Completion of processing: counter, busy panel and controls are restored as in the other
    ''' handlers.
    ''' </summary>
    Private Sub ProcesaFicherobg_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ProcesaFicherobg.RunWorkerCompleted
        lbConta.Text = conta
        Panel10.Visible = False
        activaBotones()
        gridDatos.Refresh()

    End Sub

    ''' <summary>
    ''' Locks every control that could start another job. Any control added here must also be added
    ''' to activaBotones, or it stays disabled.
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

    ''' <summary>
    ''' Exact mirror of bloqueaBotones; called from each completion handler and from every exit path
    ''' of btnBorrar_Click.
    ''' </summary>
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
    ''' Deletes the selected grid rows from FacturasXML. The work runs on the UI thread and ends
    ''' with a synchronous CargaGrid.
    ''' </summary>
    Private Sub btnBorrar_Click(sender As Object, e As EventArgs) Handles btnBorrar.Click
        Try
            accion = "Borrando..."
            lbCargando.Text = accion
            Panel10.Visible = True
            bloqueaBotones()
            numImportados = 0
            Dim numSeleccionados As Integer = 0
            Dim posicion As Integer = 0
            ' An empty data source goes straight to the warning in the Else branch; no
            ' confirmation is asked.
            If gridDatos.DataSource.Rows.count <> 0 Then
                ' Counts the selection by enumeration so the confirmation can state how many files
                ' will go.
                For Each row In gridDatos.SelectedRows
                    numSeleccionados = numSeleccionados + 1
                Next

                If MessageBox.Show("¿Desea eliminar " & numSeleccionados & " ficheros?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then

                    posicion = posicion + 1
                    lbCargando.Text = "Borrando: " & posicion & " de " & numSeleccionados & ""
                    Dim consulta As SqlCommand
                    ' A row is identified by company, NumFactura, codEmisora and PseudoFactura.
                    ' The command is built once and only its parameter values change per row.
                    consulta = New SqlCommand("delete from FacturasXML where Empresa=@empresa and NumFactura = @numFac and codEmisora=@codEmisora and PseudoFactura=@Pseudofactura", db)
                    consulta.Parameters.Add("@numFac", SqlDbType.NVarChar)
                    consulta.Parameters.Add("@codEmisora", SqlDbType.NVarChar)
                    consulta.Parameters.Add("@empresa", SqlDbType.Int)
                    consulta.Parameters.Add("@PseudoFactura", SqlDbType.NVarChar)

                    For i As Integer = 0 To gridDatos.SelectedRows.Count - 1
                        Dim NumFac, CodEmisora
                        Dim pseudoFactura As String
                        ' Each SelectedRows entry is used as an index into the data source rows.
                        NumFac = gridDatos.DataSource.rows(gridDatos.SelectedRows(i)).item("NumFactura")
                        ' If PseudoFactura cannot be read, for example because the column is
                        ' absent, an empty string is used as the key.
                        Try
                            pseudoFactura = gridDatos.DataSource.rows(gridDatos.SelectedRows(i)).item("PseudoFactura")
                        Catch ex As Exception
                            pseudoFactura = ""
                        End Try
                        CodEmisora = gridDatos.DataSource.rows(gridDatos.SelectedRows(i)).item("CodEmisora")
                        consulta.Parameters("@numFac").Value = NumFac
                        consulta.Parameters("@codEmisora").Value = CodEmisora
                        consulta.Parameters("@empresa").Value = CodigoEmpresa
                        consulta.Parameters("@PseudoFactura").Value = pseudoFactura
                        consulta.ExecuteNonQuery()


                    Next
                Else
                    ' Choosing No restores the controls and leaves without deleting or reloading.
                    activaBotones()
                    Panel10.Visible = False
                    Exit Sub
                End If


                ' Reloads the grid so deleted rows disappear, then shows the new conta.
                Call CargaGrid()
                lbConta.Text = conta
                MessageBox.Show("Eliminados " & numSeleccionados & " ficheros", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                MessageBox.Show("No hay ficheros para borrar en el grid", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If

            activaBotones()
            Panel10.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
            ' Any failure still unlocks the controls and hides the panel, so the form is not left
            ' locked.
            activaBotones()
            Panel10.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the subscriber name for the typed code within the current company and shows it in
    ''' tbNombre.
    ''' </summary>
    Private Sub btnCodigo_Click(sender As Object, e As EventArgs) Handles btnCodigo.Click
        If tbCodigo.Text <> "" Then
            ' The text must convert to Integer; otherwise a warning is shown and no query runs.
            Dim codigo As Integer
            Try
                codigo = tbCodigo.Text
            Catch ex As InvalidCastException
                MessageBox.Show("Introduce un código de cliente.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End Try
            Dim consulta As SqlCommand
            consulta = New SqlCommand("Select NombreAbonado from Abonados where empresa=@empresa and CodAbonado=" & codigo, db)
            consulta.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            Dim da As SqlDataAdapter = New SqlDataAdapter(consulta)
            Dim cb As SqlCommandBuilder = New SqlCommandBuilder(da)
            Dim dt As New DataTable()
            da.Fill(dt)
            ' Only the first row's name is shown; when no row matches, tbNombre is cleared before
            ' the warning.
            If dt.Rows.Count > 0 Then
                tbNombre.Text = dt.Rows(0)("NombreAbonado")
            Else
                tbNombre.Text = ""
                MessageBox.Show("No hay un cliente con este código.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
        Else
            MessageBox.Show("Introduce un código de cliente.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End If
    End Sub


End Class
