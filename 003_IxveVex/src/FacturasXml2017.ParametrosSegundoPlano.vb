' Reads per-company and per-distributor settings from the Empresa, ParametrosNetXML, ParametrosXML
' and Periodos tables through the shared Datos.db connection, and each reader falls back to a
' default when no row or a null value comes back. It also rewrites a subscriber's initial readings
' from the previous readings in an invoice row. The BackgroundWorker handlers run grid loading,
' importing and XML processing off the UI thread. Their completion handlers restore the form.
' bloqueaBotones, activaBotones and Panel10 bracket each long operation, so every exit path has to
' re-enable the controls and hide the panel.
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports System.ComponentModel

Partial Public Class FacturasXml2017
    Inherits System.Windows.Forms.Form

    Function F1SepararPotenciaMax() As Integer
        ' With On Error GoTo plus Resume Next, an error shows its message and execution continues
        ' at the next statement, so the function returns whatever was last assigned to it.
        On Error GoTo ERR

        ' This default is returned when the company has no row or the column is null.
        F1SepararPotenciaMax = 0

        Dim DT As New DataTable
        Dim cm As New SqlCommand("select F1SepararPotenciaMax from Empresa where codigoempresa=@empresa", Datos.db)
        cm.Parameters.AddWithValue("@empresa", Datos.CodigoEmpresa)
        Dim da As New SqlDataAdapter(cm)
        Dim cmb As New SqlCommandBuilder(da)
        da.Fill(DT)
        If DT.Rows.Count <> 0 Then
            ' A DBNull value counts as unset and keeps the 0 default.
            If DT.Rows(0).Item("F1SepararPotenciaMax") IsNot Nothing And DT.Rows(0).Item("F1SepararPotenciaMax") IsNot DBNull.Value Then
                ' The value is converted implicitly to Integer. If that fails, the handler reports
                ' the error and resumes past this line, so 0 is returned.
                F1SepararPotenciaMax = DT.Rows(0).Item("F1SepararPotenciaMax")
            End If
        End If
        DT.Dispose()

        Exit Function
ERR:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Function
    ''' <summary>
    ''' Keyed on the Empresa argument rather than Datos.CodigoEmpresa, so the caller chooses the
    ''' company. NoCompararFecha, CrearContador and NoCompararLectura use the same pattern.
    ''' </summary>
    Function AltasDirectas(ByVal Empresa As Integer) As Integer
        On Error GoTo ERR

        AltasDirectas = 0

        Dim DT As New DataTable
        ' The Integer argument is concatenated into the SQL text. For example, Empresa 5 produces
        ' "where empresa=5".
        Dim cm As New SqlCommand("select AltasDirectas from ParametrosNetXML where empresa=" & Empresa & "", Datos.db)
        Dim da As New SqlDataAdapter(cm)
        Dim cmb As New SqlCommandBuilder(da)
        da.Fill(DT)
        If DT.Rows.Count <> 0 Then
            If DT.Rows(0).Item("AltasDirectas") IsNot DBNull.Value Then
                AltasDirectas = DT.Rows(0).Item("AltasDirectas")
            End If
        End If
        DT.Dispose()

        Exit Function
ERR:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Function
    Function NoCompararFecha(ByVal Empresa As Integer) As Integer
        On Error GoTo ERR

        NoCompararFecha = 0

        Dim DT As New DataTable
        Dim cm As New SqlCommand("select NoCompararFecha from ParametrosNetXML where empresa=" & Empresa & "", Datos.db)
        Dim da As New SqlDataAdapter(cm)
        Dim cmb As New SqlCommandBuilder(da)
        da.Fill(DT)
        If DT.Rows.Count <> 0 Then
            If DT.Rows(0).Item("NoCompararFecha") IsNot DBNull.Value Then
                NoCompararFecha = DT.Rows(0).Item("NoCompararFecha")
            End If
        End If
        DT.Dispose()

        Exit Function
ERR:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Function
    ''' <summary>
    ''' Only Nothing is checked here, not DBNull. A null column therefore fails the Integer
    ''' conversion, and this handler resumes without showing a message, leaving the 0 default.
    ''' </summary>
    Function CrearContador(ByVal Empresa As Integer) As Integer
        On Error GoTo ERR

        CrearContador = 0

        Dim DT As New DataTable
        Dim cm As New SqlCommand("select CrearContador from ParametrosNetXML where empresa=" & Empresa & "", Datos.db)
        Dim da As New SqlDataAdapter(cm)
        Dim cmb As New SqlCommandBuilder(da)
        da.Fill(DT)
        If DT.Rows.Count <> 0 Then
            If DT.Rows(0).Item("CrearContador") IsNot Nothing Then
                CrearContador = DT.Rows(0).Item("CrearContador")
            End If
        End If
        DT.Dispose()

        Exit Function
ERR:

        Resume Next

    End Function
    Function NoCompararLectura(ByVal Empresa As Integer) As Integer
        On Error GoTo ERR

        NoCompararLectura = 0

        Dim DT As New DataTable
        Dim cm As New SqlCommand("select NoCompararLectura from ParametrosNetXML where empresa=" & Empresa & "", Datos.db)
        Dim da As New SqlDataAdapter(cm)
        Dim cmb As New SqlCommandBuilder(da)
        da.Fill(DT)
        If DT.Rows.Count <> 0 Then


            If DT.Rows(0).Item("NoCompararLectura") IsNot DBNull.Value Then
                NoCompararLectura = DT.Rows(0).Item("NoCompararLectura")
            End If
        End If
        DT.Dispose()

        Exit Function
ERR:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Function
    ''' <summary>
    ''' Looks up how many months a billing period type spans. It returns 2 when no Periodos row
    ''' matches the current company and type.
    ''' </summary>
    Function MesesPeriodo(ByVal Periodo As String) As Integer
        On Error GoTo ERR

        MesesPeriodo = 2

        Dim DT As New DataTable
        Dim cm As New SqlCommand("select * from Periodos where empresa=@empresa and tipo=@tipo", Datos.db)
        cm.Parameters.AddWithValue("@empresa", Datos.CodigoEmpresa)
        ' Substitutes an empty string when Periodo is Nothing, so the @tipo parameter always
        ' carries a value. The lookup then searches for tipo = '' and, if nothing matches, returns
        ' 2.
        cm.Parameters.AddWithValue("@tipo", If(Periodo, ""))
        Dim da As New SqlDataAdapter(cm)
        Dim cmb As New SqlCommandBuilder(da)
        da.Fill(DT)
        If DT.Rows.Count <> 0 Then
            If DT.Rows(0).Item("meses") IsNot Nothing Then
                ' Only the first matching row's meses is used.
                MesesPeriodo = DT.Rows(0).Item("meses")
            End If
        End If
        DT.Dispose()

        Exit Function
ERR:
        MessageBox.Show(Err.Description)
        Resume Next

    End Function
    ''' <summary>
    ''' No default is assigned up front. If an error occurs before any assignment, the function
    ''' returns the Long default of 0, which matches both explicit fallbacks below.
    ''' </summary>
    Function ConsumoCalculado(ByVal Distribuidora As Long) As Long
        On Error GoTo ERR

        Dim DT As New DataTable
        ' The company is passed as a parameter, while the distributor number is concatenated into
        ' the text.
        Dim cm As New SqlCommand("Select ConsumoCalculado from ParametrosXML where empresa=@empresa and Distribuidora=" & Distribuidora & "", Datos.db)
        cm.Parameters.AddWithValue("@empresa", Datos.CodigoEmpresa)
        Dim da As New SqlDataAdapter(cm)
        Dim cmb As New SqlCommandBuilder(da)
        da.Fill(DT)
        If DT.Rows.Count <> 0 Then
            If Not IsDBNull(DT.Rows(0).Item("ConsumoCalculado")) Then
                ConsumoCalculado = DT.Rows(0).Item("ConsumoCalculado")
            Else
                ConsumoCalculado = 0
            End If
        Else
            ConsumoCalculado = 0
        End If
        DT.Dispose()

        Exit Function
ERR:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Function
    ''' <summary>
    ''' Follows the same lookup and fallback as ConsumoCalculado, reading RectificativaSinAbono
    ''' instead.
    ''' </summary>
    Function RectificativaSinAbono(ByVal Distribuidora As Long) As Long
        On Error GoTo ERR

        Dim DT As New DataTable
        Dim cm As New SqlCommand("Select RectificativaSinAbono from ParametrosXML where empresa=@empresa and Distribuidora=" & Distribuidora & "", Datos.db)
        cm.Parameters.AddWithValue("@empresa", Datos.CodigoEmpresa)
        Dim da As New SqlDataAdapter(cm)
        Dim cmb As New SqlCommandBuilder(da)
        da.Fill(DT)
        If DT.Rows.Count <> 0 Then
            If Not IsDBNull(DT.Rows(0).Item("RectificativaSinAbono")) Then
                RectificativaSinAbono = DT.Rows(0).Item("RectificativaSinAbono")
            Else
                RectificativaSinAbono = 0
            End If
        Else
            RectificativaSinAbono = 0
        End If
        DT.Dispose()

        Exit Function
ERR:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Function
    ''' <summary>
    ''' Replaces the initial-reading row for the subscriber in dtDatos row 0 with one built from
    ''' that row's previous readings. Only row 0 is read, so dtDatos must contain at least one row.
    ''' </summary>
    Private Sub GrabarLecturasIniciales(ByVal dtDatos As DataTable)
        On Error GoTo ERR
        Dim i As Long
        ' The delete runs before the insert, so this method leaves one fresh row for this company
        ' and subscriber.
        Dim cm1 As SqlCommand = New SqlCommand("delete from [lecturas iniciales] where empresa=@empresa and codabonado=@codabonado", Datos.db)
        cm1.Parameters.AddWithValue("@empresa", Datos.CodigoEmpresa)
        cm1.Parameters.AddWithValue("@codabonado", dtDatos(0).Item("CodAbonado"))
        cm1.ExecuteNonQuery()
        ' After the delete this query returns no rows. It is still needed to give the DataTable
        ' its schema for NewRow and to let the SqlCommandBuilder generate the INSERT that
        ' da.Update runs.
        Dim cm As SqlCommand = New SqlCommand("select * from [lecturas iniciales] where empresa=@empresa and codabonado=@codabonado", Datos.db)
        cm.Parameters.AddWithValue("@empresa", Datos.CodigoEmpresa)
        cm.Parameters.AddWithValue("@codabonado", dtDatos(0).Item("CodAbonado"))
        Dim da As New SqlDataAdapter(cm)
        Dim cmb As New SqlCommandBuilder(da)
        Dim DT As New DataTable
        da.Fill(DT)
        Dim row As DataRow = DT.NewRow
        row("Empresa") = Datos.CodigoEmpresa
        row("codabonado") = dtDatos(0).Item("CodAbonado")
        ' Only Nothing is excluded. A DBNull date is copied through and stored as null.
        If dtDatos(0).Item("FechaLecturaAnt") IsNot Nothing Then
            row("FechaLectura") = dtDatos(0).Item("FechaLecturaAnt")
        End If
        ' Every period column starts at zero, so a period without a previous reading is saved as 0
        ' rather than null. MaximetroP1 to P6 are never overwritten and always stay 0.
        For i = 1 To 6
            row("ActivaP" & i & "") = 0
            row("ReactivaP" & i & "") = 0
            row("MaximetroP" & i & "") = 0
        Next
        For i = 1 To 6
            ' Copies each previous reading that is present. For example, P3ActivaAnterior = 1200
            ' with a null P3ReactivaAnterior gives ActivaP3 = 1200 and ReactivaP3 = 0.
            If dtDatos(0).Item("P" & i & "ActivaAnterior") IsNot DBNull.Value Then
                row("ActivaP" & i & "") = dtDatos(0).Item("P" & i & "ActivaAnterior")
            End If
            If dtDatos(0).Item("P" & i & "ReactivaAnterior") IsNot DBNull.Value Then
                row("ReactivaP" & i & "") = dtDatos(0).Item("P" & i & "ReactivaAnterior")
            End If
        Next
        DT.Rows.Add(row)
        da.Update(DT)

        Exit Sub
ERR:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Runs on a worker thread. Exceptions are caught here and never reach RunWorkerCompleted
    ''' through e.Error.
    ''' </summary>
    Private Sub CargarGridbg_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles CargarGridbg.DoWork
        Try
            CargaGrid()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Runs once the worker finishes. It shows the count that CargaGrid left in conta, hides the
    ''' busy panel, re-enables the controls and rebinds the grid to the reloaded data.
    ''' </summary>
    Private Sub CargarGridbg_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles CargarGridbg.RunWorkerCompleted
        lbConta.Text = conta
        Panel10.Visible = False
        activaBotones()
        Me.gridDatos.Refresh()
        gridDatos.Rebind(True)
    End Sub
    Private Sub ImportaDefectobg_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ImportaDefectobg.DoWork
        Try
            ImportaDefecto()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub ImportaDefectobg_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ImportaDefectobg.RunWorkerCompleted
        Try
            ' Passing True forces a full garbage collection before the import results are handled.
            GC.GetTotalMemory(True)
            ' Source files are deleted only when the import flagged no errors, so files that
            ' failed stay available for another attempt.
            If Not erroresImportacion Then
                borrarFicheros()
            End If
            ' Pluralises both words unless exactly one file was imported. For example, 1 gives
            ' "Importado 1 fichero" and 3 gives "Importados 3 ficheros".
            MessageBox.Show("Importado" & IIf(numImportados <> 1, "s", "") & " " & numImportados & " fichero" & IIf(numImportados <> 1, "s", ""), "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Me.activaBotones()
            Me.gridDatos.Refresh()
            Panel10.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub ImportaSeleccionbg_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ImportaSeleccionbg.DoWork
        Try
            ImportaSeleccion()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the grid-load completion, this handler refreshes the grid but does not rebind it.
    ''' </summary>
    Private Sub ImportaSeleccionbg_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ImportaSeleccionbg.RunWorkerCompleted
        lbConta.Text = conta
        Panel10.Visible = False
        activaBotones()
        Me.gridDatos.Refresh()
    End Sub
    Private Sub ProcesaFicherobg_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ProcesaFicherobg.DoWork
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
        Me.gridDatos.Refresh()
    End Sub
    ''' <summary>
    ''' Disables every control that could start another operation while one is running.
    ''' activaBotones must re-enable the same set.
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
    ''' Deletes the FacturasXML records behind the selected grid rows after asking for confirmation,
    ''' then reloads the grid. This runs synchronously on the UI thread, not through a
    ''' BackgroundWorker.
    ''' </summary>
    Private Sub btnBorrar_Click(sender As Object, e As EventArgs) Handles btnBorrar.Click
        Try
            accion = "Borrando..."
            lbCargando.Text = accion
            Panel10.Visible = True
            bloqueaBotones()
            ' Reset here, although the delete loop below does not update it.
            numImportados = 0
            Dim contadorLineasSeleccionadas As Integer = 0
            Dim contadorImportadas As Integer = 0
            ' The DataSource is used late-bound as a table, and its row count decides between
            ' deleting and warning that the grid is empty.
            If Me.gridDatos.DataSource.Rows.count <> 0 Then
                For Each fila In gridDatos.SelectedRows
                    contadorLineasSeleccionadas += 1
                Next
                ' If rows exist but none are selected, the prompt still appears and asks about 0
                ' files.
                If MessageBox.Show("¿Desea eliminar " & contadorLineasSeleccionadas & " ficheros?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    ' One command is built once and reused for every row, with only the parameter
                    ' values changing on each pass.
                    Dim cm As New SqlCommand("delete from FacturasXML where Empresa=@empresa and NumFactura = @numFac and codEmisora=@codEmisora", Datos.db)
                    cm.Parameters.Add("@numFac", SqlDbType.NVarChar)
                    cm.Parameters.Add("@codEmisora", SqlDbType.NVarChar)
                    cm.Parameters.Add("@empresa", SqlDbType.Int)
                    For i As Integer = 0 To gridDatos.SelectedRows.Count - 1
                        contadorImportadas += 1
                        Me.lbCargando.Text = "Borrando: " & contadorImportadas & " de " & contadorLineasSeleccionadas & ""
                        Dim ReadXML As XmlHelper = New XmlHelper()
                        Dim Mensaje As Facturacion2017.MensajeFacturacion = New Facturacion2017.MensajeFacturacion
                        ' Each selected entry is used as a row index into the bound table, and the
                        ' stored XML in its Fichero column is deserialized to recover the delete
                        ' key.
                        Mensaje = CType(ReadXML.Deserialize(New XmlSerializer(New Facturacion2017.MensajeFacturacion().GetType()), gridDatos.DataSource.rows(gridDatos.SelectedRows(i)).item("Fichero")), Facturacion2017.MensajeFacturacion)
                        ' The key is the fiscal code of the first ATR invoice or, when there is
                        ' none, of the first other invoice, combined with the issuer's REE code
                        ' from the header.
                        If Mensaje.Facturas.FacturaATR IsNot Nothing Then
                            cm.Parameters("@numFac").Value = Mensaje.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.CodigoFiscalFactura
                            cm.Parameters("@codEmisora").Value = Mensaje.Cabecera.CodigoREEEmpresaEmisora
                            cm.Parameters("@empresa").Value = Datos.CodigoEmpresa
                        Else
                            cm.Parameters("@numFac").Value = Mensaje.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.CodigoFiscalFactura
                            cm.Parameters("@codEmisora").Value = Mensaje.Cabecera.CodigoREEEmpresaEmisora
                            cm.Parameters("@empresa").Value = Datos.CodigoEmpresa
                        End If
                        ' Each delete commits on its own. If a later row fails, the rows already
                        ' deleted stay deleted and the catch block only restores the form.
                        cm.ExecuteNonQuery()
                    Next
                Else
                    ' Declining the prompt restores the form and leaves before the grid reload.
                    activaBotones()
                    Me.Panel10.Visible = False
                    Exit Sub
                End If
                ' The grid is reloaded directly on this thread, and the conta value it produces is
                ' then shown.
                CargaGrid()
                Me.lbConta.Text = conta
                ' The message reports the number of selected rows, not the number of records the
                ' deletes actually removed.
                MessageBox.Show("Eliminados " & contadorLineasSeleccionadas & " ficheros", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                MessageBox.Show("No hay ficheros para borrar en el grid", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
            activaBotones()
            Me.Panel10.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
            activaBotones()
            Me.Panel10.Visible = False
        End Try
    End Sub
End Class
