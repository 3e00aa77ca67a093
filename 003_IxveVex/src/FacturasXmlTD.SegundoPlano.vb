' Runs the long operations of the invoice XML form and the controls around them. Four
' BackgroundWorker pairs each run one job off the UI thread: loading, default import, selected
' import and file processing. Each DoWork catches its own exceptions, and each RunWorkerCompleted
' hides Panel10, re-enables the controls with activaBotones and refreshes gridDatos. Two routines
' replace a subscriber's row in [lecturas iniciales] from a DataTable of previous readings. The
' remaining handlers delete selected invoices by re-reading their stored XML, look up subscribers
' by code or by name, and normalise the start-date box.
Imports System.Xml.Serialization
Imports C1.Win.C1TrueDBGrid
Imports System.ComponentModel

Partial Public Class FacturasXmlTD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces the initial readings of the subscriber in the first row of dtDatos. It deletes the
    ''' existing rows for the company and CodAbonado, reads the now-empty set back only to get the
    ''' table schema, and inserts one new row built from the previous-reading columns. NombreFichero
    ''' and CUPS are used only for error reporting.
    ''' </summary>
    Private Sub GrabarLecturasIniciales(ByVal dtDatos As DataTable, ByVal NombreFichero As String, ByVal CUPS As String)

        ' Any failing statement jumps to the handler, which reports it and resumes at the
        ' statement after the one that failed. So a failed delete still lets the insert run, and a
        ' failing copy line leaves that target column at the zero set below.
        On Error GoTo ErrorGrabarAbonados

        Dim i As Object
        Dim f As Long

        Dim adaptador As SqlClient.SqlDataAdapter
        Dim comandbuilder As SqlClient.SqlCommandBuilder


        'borramos las lecturas que existan anteriormente en la tabla de lecturas iniciales

        i = New SqlClient.SqlCommand("delete from [lecturas iniciales] where empresa=@empresa and codabonado=@codabonado", db)
        i.Parameters.AddWithValue("@empresa", CodigoEmpresa)
        i.Parameters.AddWithValue("@codabonado", dtDatos(0).Item("CodAbonado"))
        i.ExecuteNonQuery()

        ' Uses the same filter as the delete, so the fill returns no rows. It only gives data_set
        ' the column layout that NewRow needs.
        i = New SqlClient.SqlCommand("select * from [lecturas iniciales] where empresa=@empresa and codabonado=@codabonado", db)
        i.Parameters.AddWithValue("@empresa", CodigoEmpresa)
        i.Parameters.AddWithValue("@codabonado", dtDatos(0).Item("CodAbonado"))
        adaptador = New SqlClient.SqlDataAdapter(i)
        ' The builder must exist before Update, which relies on it to generate the INSERT for the
        ' added row.
        comandbuilder = New SqlClient.SqlCommandBuilder(adaptador)
        Dim data_set As New DataTable
        adaptador.Fill(data_set)
        Dim linea As DataRow = data_set.NewRow

        linea.Item("Empresa") = CodigoEmpresa
        linea.Item("codabonado") = dtDatos(0).Item("CodAbonado")
        If dtDatos(0).Item("FechaLecturaAnt") IsNot Nothing Then
            linea.Item("FechaLectura") = dtDatos(0).Item("FechaLecturaAnt")
        End If

        ' Every reading column starts at zero so the inserted row has no empty periods. The
        ' maximeter columns stay zero because nothing below overwrites them.
        For f = 1 To 6
            linea.Item(("ActivaP" & f) & "") = 0
            linea.Item(("ReactivaP" & f) & "") = 0
            linea.Item(("MaximetroP" & f) & "") = 0
        Next
        linea.Item("ReactivaCapacitivaP6") = 0

        ' Overlays the previous readings, mapping source to target by period number: for example,
        ' f = 3 copies P3ActivaAnterior into ActivaP3 and P3ReactivaAnterior into ReactivaP3.
        For f = 1 To 6
            If dtDatos(0).Item("P" & f & "ActivaAnterior") IsNot Nothing Then linea.Item(("ActivaP" & f) & "") = dtDatos(0).Item("P" & f & "ActivaAnterior")
            If dtDatos(0).Item("P" & f & "ReactivaAnterior") IsNot Nothing Then linea.Item(("ReactivaP" & f) & "") = dtDatos(0).Item("P" & f & "ReactivaAnterior")
        Next

        ' Capacitive reactive energy is carried over for period 6 only.
        If dtDatos(0).Item("P6ReActivaCapacitivaAnterior") IsNot Nothing Then linea.Item("ReactivaCapacitivaP6") = dtDatos(0).Item("P6ReActivaCapacitivaAnterior")

        data_set.Rows.Add(linea)
        ' Sends the single added row to the database as an insert through the builder's generated
        ' command.
        adaptador.Update(data_set)

        Exit Sub

' When OcultarMensajesF1 is set, the message goes to the message table with the file name and
' CUPS; otherwise it is shown in a box. Resume Next then continues the routine rather than leaving
' it.
ErrorGrabarAbonados:
        If OcultarMensajesF1 Then
            GrabarTablaMensajes(Err.Description, NombreFichero, CUPS.ToString, "CE")
        Else
            MsgBox(Err.Description)
        End If
        Resume Next
    End Sub


    ''' <summary>
    ''' Does the same replacement as GrabarLecturasIniciales, but takes the subscriber and readings
    ''' from row Lectura of dtDatos instead of row 0. For example, Lectura = 1 uses the second row.
    ''' Error handling behaves the same way.
    ''' </summary>
    Private Sub GrabarLecturasIniciales2Lecturas(ByVal dtDatos As DataTable, ByVal NombreFichero As String, ByVal CUPS As String, ByVal Lectura As Long)

        On Error GoTo ErrorGrabarAbonados

        Dim i As Object
        Dim f As Long

        Dim adaptador As SqlClient.SqlDataAdapter
        Dim comandbuilder As SqlClient.SqlCommandBuilder


        'borramos las lecturas que existan anteriormente en la tabla de lecturas iniciales

        i = New SqlClient.SqlCommand("delete from [lecturas iniciales] where empresa=@empresa and codabonado=@codabonado", db)
        i.Parameters.AddWithValue("@empresa", CodigoEmpresa)
        i.Parameters.AddWithValue("@codabonado", dtDatos(Lectura).Item("CodAbonado"))
        i.ExecuteNonQuery()

        i = New SqlClient.SqlCommand("select * from [lecturas iniciales] where empresa=@empresa and codabonado=@codabonado", db)
        i.Parameters.AddWithValue("@empresa", CodigoEmpresa)
        i.Parameters.AddWithValue("@codabonado", dtDatos(Lectura).Item("CodAbonado"))
        adaptador = New SqlClient.SqlDataAdapter(i)
        comandbuilder = New SqlClient.SqlCommandBuilder(adaptador)
        Dim data_set As New DataTable
        adaptador.Fill(data_set)
        Dim linea As DataRow = data_set.NewRow

        linea.Item("Empresa") = CodigoEmpresa
        linea.Item("codabonado") = dtDatos(Lectura).Item("CodAbonado")
        If dtDatos(Lectura).Item("FechaLecturaAnt") IsNot Nothing Then
            linea.Item("FechaLectura") = dtDatos(Lectura).Item("FechaLecturaAnt")
        End If

        For f = 1 To 6
            linea.Item(("ActivaP" & f) & "") = 0
            linea.Item(("ReactivaP" & f) & "") = 0
            linea.Item(("MaximetroP" & f) & "") = 0
        Next
        linea.Item("ReactivaCapacitivaP6") = 0

        For f = 1 To 6
            If dtDatos(Lectura).Item("P" & f & "ActivaAnterior") IsNot Nothing Then linea.Item(("ActivaP" & f) & "") = dtDatos(Lectura).Item("P" & f & "ActivaAnterior")
            If dtDatos(Lectura).Item("P" & f & "ReactivaAnterior") IsNot Nothing Then linea.Item(("ReactivaP" & f) & "") = dtDatos(Lectura).Item("P" & f & "ReactivaAnterior")
        Next

        If dtDatos(Lectura).Item("P6ReActivaCapacitivaAnterior") IsNot Nothing Then linea.Item("ReactivaCapacitivaP6") = dtDatos(Lectura).Item("P6ReActivaCapacitivaAnterior")

        data_set.Rows.Add(linea)
        adaptador.Update(data_set)

        Exit Sub

ErrorGrabarAbonados:
        If OcultarMensajesF1 Then
            GrabarTablaMensajes(Err.Description, NombreFichero, CUPS.ToString, "CE")
        Else
            MsgBox(Err.Description)
        End If
        Resume Next
    End Sub

#Region "Trabajos segundo plano"
    ''' <summary>
    ''' Runs on a worker thread. The exception is caught here, so RunWorkerCompleted still runs
    ''' normally and restores the controls.
    ''' </summary>
    Private Sub CargarGridbg_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles CargarGridbg.DoWork
        Try
            CargaGrid()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")

        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread when the worker was started from it, which is why it can update labels
    ''' and the grid. Rebind re-reads the grid's data source.
    ''' </summary>
    Private Sub CargarGridbg_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles CargarGridbg.RunWorkerCompleted
        lbConta.Text = conta
        Panel10.Visible = False
        activaBotones()
        gridDatos.Refresh()
        gridDatos.Rebind(True)
        Me.Refresh()
    End Sub

    Private Sub ImportaDefectobg_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles ImportaDefectobg.DoWork
        Try
            ImportaDefecto()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")

        End Try
    End Sub

    Private Sub ImportaDefectobg_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ImportaDefectobg.RunWorkerCompleted
        Try
            ' Passing True forces a full garbage collection before the summary is shown.
            GC.GetTotalMemory(True)
            ' Files are removed only when erroresImportacion is False, so a failed import leaves
            ' them in place.
            If Not erroresImportacion Then borrarFicheros()
            ' Pluralises on numImportados: 1 gives "Importado 1 fichero", 3 gives "Importados 3
            ' ficheros", and 0 gives "Importados 0 ficheros".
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
    ''' Does the same restore as the grid load, but without the rebind.
    ''' </summary>
    Private Sub ImportaSeleccionbg_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ImportaSeleccionbg.RunWorkerCompleted
        lbConta.Text = conta
        Panel10.Visible = False
        activaBotones()
        gridDatos.Refresh()
    End Sub

    Private Sub ProcesaFicherobg_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles ProcesaFicherobg.DoWork
        Try
            ProcesaFicheroXML()
            ' Cleared only after ProcesaFicheroXML returns without an exception, so later errors
            ' in the reading routines are shown in a box again. After an exception the flag keeps
            ' its value.
            OcultarMensajesF1 = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")

        End Try
    End Sub

    Private Sub ProcesaFicherobg_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ProcesaFicherobg.RunWorkerCompleted
        lbConta.Text = conta
        Panel10.Visible = False
        activaBotones()
        gridDatos.Refresh()
    End Sub

#End Region

    ''' <summary>
    ''' Disables the filter, import, process and delete buttons and the filter groups while work is
    ''' in progress. activaBotones is its exact inverse, and every exit from btnBorrar_Click calls
    ''' it to undo this.
    ''' </summary>
    Private Sub bloqueaBotones()
        btnFiltrar.Enabled = False  'boton refresco de datos  del panel derecho
        btnImportaDefecto.Enabled = False
        btnImportaSeleccion.Enabled = False
        btnProcesar.Enabled = False
        gbFecha.Enabled = False
        gbTipo.Enabled = False
        gbCierre.Enabled = False
        gbTipoFactura.Enabled = False
        gbIncidencias.Enabled = False
        gbEstado.Enabled = False
        gbTipoIncidencia.Enabled = False
        btnBorrar.Enabled = False
    End Sub

    Private Sub activaBotones()
        btnFiltrar.Enabled = True  'boton refresco de datos  del panel derecho
        btnImportaDefecto.Enabled = True
        btnImportaSeleccion.Enabled = True
        btnProcesar.Enabled = True
        gbFecha.Enabled = True
        gbTipo.Enabled = True
        gbCierre.Enabled = True
        gbTipoFactura.Enabled = True
        gbIncidencias.Enabled = True
        gbEstado.Enabled = True
        gbTipoIncidencia.Enabled = True
        btnBorrar.Enabled = True
    End Sub

    ''' <summary>
    ''' Deletes the selected invoices after confirmation, then reloads the grid synchronously on the
    ''' UI thread. Each selected row's stored XML is deserialised to recover the key that
    ''' FacturasXML rows are matched on.
    ''' </summary>
    Private Sub btnBorrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBorrar.Click
        Try
            accion = "Borrando..."
            lbCargando.Text = accion
            Panel10.Visible = True
            bloqueaBotones()
            numImportados = 0
            Dim numFilas As Integer = 0
            Dim aBorrar As Integer = 0

            ' With an empty data source nothing is counted and only a notice is shown.
            If gridDatos.DataSource.Rows.count <> 0 Then

                For Each gridRow As Object In gridDatos.SelectedRows      'aqui puedo contar numero de filas selelccionadas
                    numFilas += 1
                Next

                ' Answering No restores the controls and leaves without touching the database.
                If MessageBox.Show("¿Desea eliminar " & numFilas & " ficheros?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    aBorrar += 1
                    lbCargando.Text = "Borrando: " & aBorrar & " de " & numFilas & ""

                    ' One command is built once and reused for every row; only the three parameter
                    ' values change on each pass.
                    Dim valor As SqlClient.SqlCommand
                    valor = New SqlClient.SqlCommand("delete from FacturasXML where Empresa=@empresa and NumFactura = @numFac and codEmisora=@codEmisora", db)
                    valor.Parameters.Add("@numFac", SqlDbType.NVarChar)
                    valor.Parameters.Add("@codEmisora", SqlDbType.NVarChar)
                    valor.Parameters.Add("@empresa", SqlDbType.Int)


                    For k = 0 To gridDatos.SelectedRows.Count - 1

                        Dim Texto As New XmlHelper
                        Dim Factura As New FacturacionTD.MensajeFacturacion
                        ' The Fichero column holds the full message XML. SelectedRows(k) is used
                        ' as the row index into the data source.
                        Factura = Texto.Deserialize(New XmlSerializer(New FacturacionTD.MensajeFacturacion().GetType), gridDatos.DataSource.rows(gridDatos.SelectedRows(k)).item("Fichero"))

                        ' Messages with ATR invoices take the fiscal number of the first
                        ' FacturaATR; any other message takes it from the first entry of
                        ' OtrasFacturas. Only that first invoice's number is used for the delete.
                        If Factura.Facturas.FacturaATR IsNot Nothing Then

                            valor.Parameters("@numFac").Value = Factura.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.CodigoFiscalFactura
                            valor.Parameters("@codEmisora").Value = Factura.Cabecera.CodigoREEEmpresaEmisora
                            valor.Parameters("@empresa").Value = CodigoEmpresa
                        Else

                            valor.Parameters("@numFac").Value = Factura.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.CodigoFiscalFactura
                            valor.Parameters("@codEmisora").Value = Factura.Cabecera.CodigoREEEmpresaEmisora
                            valor.Parameters("@empresa").Value = CodigoEmpresa

                        End If
                        ' Removes every FacturasXML row of this company with that invoice number
                        ' and issuing company code.
                        valor.ExecuteNonQuery()

                    Next
                Else
                    activaBotones()
                    Panel10.Visible = False
                    Exit Sub
                End If
                ' The grid is reloaded directly here, not through CargarGridbg, so lbConta can be
                ' updated right after.
                CargaGrid()
                lbConta.Text = conta
                MessageBox.Show("Eliminados " & numFilas & " ficheros", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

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

    ''' <summary>
    ''' Fills tbNombre with the subscriber name for the code typed in tbCodigo. If no subscriber of
    ''' this company has that code, it clears tbNombre and shows a warning.
    ''' </summary>
    Private Sub btnCodigo_Click(sender As Object, e As EventArgs) Handles btnCodigo.Click
        If tbCodigo.Text <> "" Then
            ' The text must convert to Integer; anything else is reported here, before the query runs.
            If Not IsNumeric(tbCodigo.Text) Then
                MessageBox.Show("Introduce un código de cliente.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            ' Converts the checked text to a number, so "12" looks up subscriber code 12.
            Dim codigo As Integer = tbCodigo.Text
            Dim valor = New SqlClient.SqlCommand("Select NombreAbonado from Abonados where empresa=@empresa and CodAbonado=@codigo", db)
            valor.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            valor.Parameters.AddWithValue("@codigo", codigo)
            Dim adaptador = New SqlClient.SqlDataAdapter(valor)
            Dim cmdBuilder = New SqlClient.SqlCommandBuilder(adaptador)

            Dim data_set As New DataTable
            adaptador.Fill(data_set)
            ' Only the first matching row is used.
            If data_set.Rows.Count > 0 Then
                tbNombre.Text = data_set.Rows(0).Item("NombreAbonado")
            Else
                tbNombre.Text = ""
                MessageBox.Show("No hay un cliente con este código.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
        Else
            MessageBox.Show("Introduce un código de cliente.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    ''' <summary>
    ''' Reverse lookup that matches the full name exactly. When several subscribers share it, the
    ''' code from the first returned row is written to tbCodigo.
    ''' </summary>
    Private Sub btnNombre_Click(sender As Object, e As EventArgs) Handles btnNombre.Click
        If tbNombre.Text <> "" Then
            Dim nombre As String = tbNombre.Text
            Dim valor = New SqlClient.SqlCommand("Select codAbonado from Abonados where empresa=@empresa and NombreAbonado=@nombre", db)
            valor.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            valor.Parameters.AddWithValue("@nombre", nombre)
            Dim adaptador = New SqlClient.SqlDataAdapter(valor)
            Dim cmdBuilder = New SqlClient.SqlCommandBuilder(adaptador)

            Dim data_set As New DataTable
            adaptador.Fill(data_set)
            If data_set.Rows.Count > 0 Then
                tbCodigo.Text = data_set.Rows(0).Item("codAbonado")
            Else
                tbCodigo.Text = ""
                MessageBox.Show("No hay un cliente con este nombre.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
        Else
            MessageBox.Show("Introduce un nombre de cliente.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    ''' <summary>
    ''' Normalises the typed start date when the box loses focus and keeps dtDesde in step with it.
    ''' </summary>
    Private Sub txtFechaDesde_LostFocus(sender As Object, e As EventArgs) Handles txtFechaDesde.LostFocus
        Try
            If txtFechaDesde.Text <> "" Then
                If IsDate(txtFechaDesde.Text) Then
                    Dim fecha As Date = Date.Parse(txtFechaDesde.Text)
                    ' Rewrites the text as day/month/year with two-digit day and month, so a
                    ' single-digit day or month gains a leading zero.
                    txtFechaDesde.Text = Format(fecha, "dd/MM/yyyy")
                    dtDesde.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    ' Focus goes back to the box with the whole text selected, so typing replaces
                    ' the invalid entry. dtDesde keeps its previous value.
                    txtFechaDesde.Focus()
                    txtFechaDesde.SelectionStart = 0
                    txtFechaDesde.SelectionLength = txtFechaDesde.Text.Length
                End If
            Else
                ' An empty box does not leave dtDesde at its previous value; it is set to a fixed
                ' early date instead.
                dtDesde.Value = CDate("01/01/1753")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
End Class
