' Runs the long tasks of the invoice-XML form on BackgroundWorkers and handles its button and
' field events. Grid loading, default import, selected-file import and XML processing each have a
' DoWork handler that calls the worker routine and a RunWorkerCompleted handler that hides
' Panel10, re-enables the controls and refreshes the grid. bloqueaBotones and activaBotones switch
' the same controls off and on around that work. Shared form state passes results between the two
' sides: conta, numImportados, erroresImportacion and OcultarMensajesF1. The remaining handlers
' store initial meter readings, delete selected invoices, look up subscribers by code or name, and
' normalise a typed start date.
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports C1.Win.C1TrueDBGrid
Imports System.Windows.Forms

Imports IxveVex.FacturacionV3

Partial Public Class FacturasXmlV3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces the initial-readings row for the subscriber in row 0 of dtDatos. It first deletes
    ''' any row for this company and CodAbonado. It then selects the same filter, which is now
    ''' empty, so the command builder can derive an INSERT, and it adds one new row. Errors are
    ''' written to the message table when OcultarMensajesF1 is set and shown in a box otherwise.
    ''' Resume Next then continues with the next statement, so a failed delete still lets the insert
    ''' be tried.
    ''' </summary>
    Private Sub GrabarLecturasIniciales(dtDatos As System.Data.DataTable, NombreFichero As String, ByVal CUPS As String)
        On Error GoTo Error1
        Dim a As Long
        ' Deleting first means the later Update inserts a fresh row instead of adding a second one
        ' beside an old row.
        Dim comando = New SqlClient.SqlCommand("delete from [lecturas iniciales] where empresa=" & CodigoEmpresa &
                                               " and codabonado=@codabonado", db)
        comando.Parameters.AddWithValue("@codabonado", dtDatos(0)("CodAbonado"))
        comando.ExecuteNonQuery()

        Dim Comando2 = New SqlClient.SqlCommand("select * from [lecturas iniciales] where empresa=" & CodigoEmpresa &
                                                " and codabonado=@codabonado", db)
        Comando2.Parameters.AddWithValue("@codabonado", dtDatos(0)("CodAbonado"))
        Dim adaptador As New SqlClient.SqlDataAdapter(Comando2)
        ' The builder gives adaptador.Update its INSERT command, derived from the select's schema.
        ' Without it, Update has no command to add the new row.
        Dim cb As New SqlClient.SqlCommandBuilder(adaptador)
        Dim dt As New DataTable
        adaptador.Fill(dt)
        Dim fila As DataRow
        fila = dt.NewRow
        fila("Empresa") = CodigoEmpresa
        fila("codabonado") = dtDatos(0)("CodAbonado")

        If Not dtDatos(0)("FechaLecturaAnt") Is Nothing Then
            fila("FechaLectura") = dtDatos(0)("FechaLecturaAnt")
        End If

        ' Every period column starts at 0 so a missing previous reading is stored as zero, not
        ' null. For example, if only P1 and P2 have previous active readings, ActivaP3 to ActivaP6
        ' stay 0.
        For a = 1 To 6
            fila("ActivaP" & a & "") = 0
            fila("ReactivaP" & a & "") = 0
            fila("MaximetroP" & a & "") = 0
        Next
        fila("ReactivaCapacitivaP6") = 0
        ' Column names are built from the loop index, so a = 3 copies P3ActivaAnterior into
        ' ActivaP3 and P3ReactivaAnterior into ReactivaP3. DBNull source cells keep the zero
        ' default. Maximeter columns are never copied and stay 0.
        For a = 1 To 6
            If Not dtDatos(0)("P" & a & "ActivaAnterior") Is DBNull.Value Then
                fila("ActivaP" & a & "") = dtDatos(0)("P" & a & "ActivaAnterior")
            End If

            If Not dtDatos(0)("P" & a & "ReactivaAnterior") Is DBNull.Value Then
                fila("ReactivaP" & a & "") = dtDatos(0)("P" & a & "ReactivaAnterior")
            End If
        Next


        If Not dtDatos(0)("P6ReActivaCapacitivaAnterior") Is DBNull.Value Then
            fila("ReactivaCapacitivaP6") = dtDatos(0)("P6ReActivaCapacitivaAnterior")
        End If

        dt.Rows.Add(fila)
        adaptador.Update(dt)
        Exit Sub
Error1:
        If OcultarMensajesF1 Then
            GrabarTablaMensajes(Err.Description, NombreFichero, CUPS.ToString, "CE")
        Else
            MsgBox(Err.Description)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Does the same delete-then-insert as GrabarLecturasIniciales, but reads row index Lectura of
    ''' dtDatos instead of row 0. This lets a caller holding several reading rows store the one it
    ''' picks. Its presence tests compare with Nothing, and a DBNull cell passes them, so DBNull
    ''' values are copied over the zero defaults.
    ''' </summary>
    Private Sub GrabarLecturasIniciales2Lecturas(dtDatos As System.Data.DataTable, NombreFichero As String, ByVal CUPS As String, ByVal Lectura As Long)
        On Error GoTo Error1
        Dim a As Long
        Dim comando = New SqlClient.SqlCommand("delete from [lecturas iniciales] where empresa=" & CodigoEmpresa &
                                               " and codabonado=@codabonado", db)
        comando.Parameters.AddWithValue("@codabonado", dtDatos(Lectura)("CodAbonado"))
        comando.ExecuteNonQuery()

        Dim Comando2 = New SqlClient.SqlCommand("select * from [lecturas iniciales] where empresa=" & CodigoEmpresa &
                                                " and codabonado=@codabonado", db)
        Comando2.Parameters.AddWithValue("@codabonado", dtDatos(Lectura)("CodAbonado"))
        Dim adaptador As New SqlClient.SqlDataAdapter(Comando2)
        Dim cb As New SqlClient.SqlCommandBuilder(adaptador)
        Dim dt As New DataTable
        adaptador.Fill(dt)
        Dim fila As DataRow
        fila = dt.NewRow
        fila("Empresa") = CodigoEmpresa
        fila("codabonado") = dtDatos(Lectura)("CodAbonado")

        If Not dtDatos(Lectura)("FechaLecturaAnt") Is Nothing Then
            fila("FechaLectura") = dtDatos(Lectura)("FechaLecturaAnt")
        End If

        For a = 1 To 6
            fila("ActivaP" & a & "") = 0
            fila("ReactivaP" & a & "") = 0
            fila("MaximetroP" & a & "") = 0
        Next
        fila("ReactivaCapacitivaP6") = 0


        For a = 1 To 6
            If Not dtDatos(Lectura)("P" & a & "ActivaAnterior") Is Nothing Then
                fila("ActivaP" & a & "") = dtDatos(Lectura)("P" & a & "ActivaAnterior")
            End If

            If Not dtDatos(Lectura)("P" & a & "ReactivaAnterior") Is Nothing Then
                fila("ReactivaP" & a & "") = dtDatos(Lectura)("P" & a & "ReactivaAnterior")
            End If
        Next
        If Not dtDatos(Lectura)("P6ReActivaCapacitivaAnterior") Is Nothing Then
            fila("ReactivaCapacitivaP6") = dtDatos(Lectura)("P6ReActivaCapacitivaAnterior")
        End If

        dt.Rows.Add(fila)
        adaptador.Update(dt)
        Exit Sub
Error1:
        If OcultarMensajesF1 Then
            GrabarTablaMensajes(Err.Description, NombreFichero, CUPS.ToString, "CE")
        Else
            MsgBox(Err.Description)
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' CargaGrid runs on the worker thread. An exception is caught and shown here, so the worker
    ''' still ends normally and the completed handler always runs.
    ''' </summary>
    Private Sub CargarGridbg_DoWork(ByVal sender As Object,
                ByVal e As System.ComponentModel.DoWorkEventArgs) Handles CargarGridbg.DoWork
        Try
            CargaGrid()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Runs back on the UI thread. It shows the count left in conta, hides the progress panel and
    ''' rebinds the grid so it picks up the data reloaded by CargaGrid.
    ''' </summary>
    Private Sub CargarGridbg_RunWorkerCompleted(ByVal sender As Object,
    ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles CargarGridbg.RunWorkerCompleted

        lbConta.Text = conta
        Panel10.Visible = False

        activaBotones()
        gridDatos.Refresh()
        gridDatos.Rebind(True)
        Me.Refresh()
    End Sub

    Private Sub ImportaDefectobg_DoWork(ByVal sender As Object,
         ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ImportaDefectobg.DoWork
        Try
            ImportaDefecto()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    Private Sub ImportaDefectobg_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ImportaDefectobg.RunWorkerCompleted
        Try
            ' Passing True makes the call wait for a full garbage collection before the summary is
            ' shown.
            GC.GetTotalMemory(True)

            ' Source files are removed only when the import recorded no errors, so files from a
            ' failed run stay available.
            If Not erroresImportacion Then
                borrarFicheros()
            End If

            ' Pluralises by count: numImportados = 1 gives "Importado 1 fichero", while 0 or 3
            ' give "Importados 0 ficheros" or "Importados 3 ficheros".
            MessageBox.Show("Importado" & IIf(Not numImportados = 1, "s", "") & " " & numImportados & " fichero" & IIf(Not numImportados = 1, "s", ""), "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            activaBotones()
            gridDatos.Refresh()
            Panel10.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub


    Private Sub ImportaSeleccionbg_DoWork(ByVal sender As Object,
           ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ImportaSeleccionbg.DoWork
        Try
            ImportaSeleccion()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Shares the finishing steps of the other completion handlers but does not rebind the grid.
    ''' </summary>
    Private Sub ImportaSeleccionbg_RunWorkerCompleted(ByVal sender As Object,
   ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ImportaSeleccionbg.RunWorkerCompleted

        lbConta.Text = conta
        Panel10.Visible = False
        activaBotones()
        gridDatos.Refresh()

    End Sub

    Private Sub ProcesaFicherobg_DoWork(ByVal sender As Object,
          ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ProcesaFicherobg.DoWork
        Try
            ProcesaFicheroXML()
            ' The silent-error flag is cleared after processing so later errors show message boxes
            ' again. It stays set if ProcesaFicheroXML throws, because the catch skips this line.
            OcultarMensajesF1 = False

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub ProcesaFicherobg_RunWorkerCompleted(ByVal sender As Object,
   ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ProcesaFicherobg.RunWorkerCompleted
        lbConta.Text = conta
        Panel10.Visible = False
        activaBotones()
        gridDatos.Refresh()
    End Sub


    ''' <summary>
    ''' Disables the filter, import, process and delete buttons and the filter group boxes while
    ''' work runs. activaBotones re-enables exactly this set, so a control added here must be added
    ''' there too.
    ''' </summary>
    Private Sub bloqueaBotones()

        btnFiltrar.Enabled = False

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

        btnFiltrar.Enabled = True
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
    ''' Deletes the FacturasXML rows behind the selected grid rows after the user confirms. The key
    ''' is not read from grid columns. Each row's stored XML in Fichero is deserialised, and the
    ''' fiscal invoice code comes from the first ATR invoice, or from the first other invoice when
    ''' there is none. The issuing company code comes from the header. Afterwards the grid is
    ''' reloaded and the count is shown.
    ''' </summary>
    Private Sub btnBorrar_Click(sender As Object, e As EventArgs) Handles btnBorrar.Click
        Try
            accion = "Borrando..."
            lbCargando.Text = accion
            Panel10.Visible = True
            bloqueaBotones()
            numImportados = 0
            Dim Fila As Integer = 0
            Dim numBorrados As Integer = 0
            Dim registro
            If gridDatos.DataSource.Rows.count <> 0 Then
                ' Counts the selection for the confirmation question and the "n of m" progress
                ' text.
                For Each registro In gridDatos.SelectedRows
                    Fila += 1
                Next
                If MessageBox.Show("¿Desea eliminar " & Fila & " ficheros?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    ' The command and its typed parameters are built once. Only the parameter
                    ' values change for each selected row.
                    Dim comando As New SqlClient.SqlCommand("delete from FacturasXML where Empresa=@empresa and NumFactura = @numFac and codEmisora=@codEmisora", db)
                    comando.Parameters.Add("@numFac", SqlDbType.NVarChar)
                    comando.Parameters.Add("@codEmisora", SqlDbType.NVarChar)
                    comando.Parameters.Add("@empresa", SqlDbType.Int)
                    For i As Integer = 0 To gridDatos.SelectedRows.Count - 1
                        numBorrados += 1
                        lbCargando.Text = "Borrando: " & numBorrados & " de " & Fila & ""
                        Dim x As New XmlHelper
                        Dim mensaje As New IxveVex.FacturacionV3.MensajeFacturacion
                        ' The value returned by SelectedRows(i) is used as the index into the data
                        ' source rows to fetch that row's XML.
                        mensaje = x.Deserialize(New XmlSerializer(New IxveVex.FacturacionV3.MensajeFacturacion().GetType()), gridDatos.DataSource.rows(gridDatos.SelectedRows(i))("Fichero"))
                        If Not mensaje.Facturas.FacturaATR Is Nothing Then
                            comando.Parameters("@numFac").Value = mensaje.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.CodigoFiscalFactura
                            comando.Parameters("@codEmisora").Value = mensaje.Cabecera.CodigoREEEmpresaEmisora
                            comando.Parameters("@empresa").Value = CodigoEmpresa
                        Else
                            comando.Parameters("@numFac").Value = mensaje.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.CodigoFiscalFactura
                            comando.Parameters("@codEmisora").Value = mensaje.Cabecera.CodigoREEEmpresaEmisora
                            comando.Parameters("@empresa").Value = CodigoEmpresa
                        End If
                        comando.ExecuteNonQuery()
                    Next
                Else
                    ' When the user answers No, the controls and panel are restored and the
                    ' handler returns without reloading the grid.
                    activaBotones()
                    Panel10.Visible = False
                    Exit Sub
                End If
                ' The reload runs synchronously here, not through CargarGridbg, so conta is
                ' already updated when the count is shown.
                CargaGrid()
                lbConta.Text = conta
                MessageBox.Show("Eliminados " & Fila & " ficheros",
                                    "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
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
    ''' Fills the name box from a typed subscriber code. Text that CInt cannot convert is rejected
    ''' with a warning before any query runs. When a match is found, the first returned row supplies
    ''' the name.
    ''' </summary>
    Private Sub btnCodigo_Click(sender As Object, e As EventArgs) Handles btnCodigo.Click
        If tbCodigo.Text <> "" Then

            Dim codabon As Integer
            Try
                codabon = CInt(tbCodigo.Text)
            Catch ex As Exception
                MessageBox.Show("Introduce un código de cliente.", "Welnerio",
                        MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End Try

            Dim Comando2 As New SqlClient.SqlCommand("Select NombreAbonado from Abonados where empresa=" & CodigoEmpresa & " and CodAbonado=" & codabon, db)
            Dim adaptador3 As New SqlClient.SqlDataAdapter(Comando2)
            Dim cb3 As New SqlClient.SqlCommandBuilder(adaptador3)
            Dim dt3 As New DataTable
            adaptador3.Fill(dt3)
            If dt3.Rows.Count > 0 Then
                tbNombre.Text = dt3.Rows(0)("NombreAbonado")
            Else
                tbNombre.Text = ""
                MessageBox.Show("No hay un cliente con este código.", "Welnerio",
                        MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
        Else
            MessageBox.Show("Introduce un código de cliente.", "Welnerio",
                        MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    ''' <summary>
    ''' Does the reverse lookup, matching the name exactly through a parameter. If several
    ''' subscribers share that name, the code of the first returned row is used.
    ''' </summary>
    Private Sub btnNombre_Click(sender As Object, e As EventArgs) Handles btnNombre.Click
        If tbNombre.Text <> "" Then
            Dim nombre As String = tbNombre.Text

            Dim Comando2 As New SqlClient.SqlCommand("Select codAbonado from Abonados where empresa=" & CodigoEmpresa & " and NombreAbonado=@nombre", db)
            Comando2.Parameters.AddWithValue("@nombre", nombre)
            Dim adaptador3 As New SqlClient.SqlDataAdapter(Comando2)
            Dim cb3 As New SqlClient.SqlCommandBuilder(adaptador3)
            Dim dt3 As New DataTable
            adaptador3.Fill(dt3)
            If dt3.Rows.Count > 0 Then
                tbCodigo.Text = dt3.Rows(0)("codAbonado")
            Else
                tbCodigo.Text = ""
                MessageBox.Show("No hay un cliente con este nombre.", "Welnerio",
                        MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
        Else
            MessageBox.Show("Introduce un nombre de cliente.", "Welnerio",
                        MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    ''' <summary>
    ''' When the date box loses focus, valid text is parsed, rewritten as dd/MM/yyyy and copied into
    ''' the dtDesde picker. Invalid text keeps focus and is fully selected for retyping. Empty text
    ''' resets the picker to a fixed lower-bound date, so the filter has no start limit.
    ''' </summary>
    Private Sub txtFechaDesde_LostFocus(sender As Object, e As EventArgs) Handles txtFechaDesde.LostFocus
        Try
            If txtFechaDesde.Text <> "" Then
                If IsDate(txtFechaDesde.Text) Then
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
                dtDesde.Value = "01/01/1753"
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
End Class
