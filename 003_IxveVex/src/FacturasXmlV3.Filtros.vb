' Holds the invoice form's filter, processing and viewing handlers. The Filtrar and Procesar
' clicks turn combo-box choices into form-level fields (cbTipoFacturaText, codIncidencia, and for
' filtering also PeriodoFacturacion). Each click then locks the buttons and starts a background
' worker: CargarGridbg to filter, ProcesaFicherobg to process. The fields are assigned before the
' worker starts, so they hold the selection made at click time. The radio buttons rebuild the
' invoice-type list, and the grid's cell button opens a row's stored XML in an external program.
Imports System.Xml
Imports System.Security.Cryptography.X509Certificates
Imports APIVerifactu
Imports System.Net.Security
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json

Partial Public Class FacturasXmlV3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the loading panel with the current action text before any work begins, so the user
    ''' sees feedback while the worker runs.
    ''' </summary>
    Private Sub btnFiltrar_Click(sender As Object, e As EventArgs) Handles btnFiltrar.Click
        accion = "Filtrando..."
        lbCargando.Text = accion
        Panel10.Visible = True

        cbTipoFacturaText = cbTipoFactura.Text

        ' Maps the visible incidence text to a code: "Todas" stores the string "%", and each other
        ' entry stores a number from 1 to 29, for example "Iva = 0" gives 7. Text matching no case
        ' leaves codIncidencia at its previous value. This table is repeated in btnProcesar_Click,
        ' so both copies must be edited together.
        Select Case cbTipoIncidencia.Text

            Case "Todas"
                codIncidencia = "%"
            Case "Distribuidora origen inexistente"
                codIncidencia = 1
            Case "Comercializadora destino inexistente"
                codIncidencia = 2
            Case "Cups inexistente"
                codIncidencia = 3
            Case "Cliente sin lecturas en el sistema"
                codIncidencia = 4
            Case "Cliente con lectura anterior diferente"
                codIncidencia = 5
            Case "Base + Iva <> Total"
                codIncidencia = 6
            Case "Iva = 0"
                codIncidencia = 7
            Case "Contador diferente al instalado"
                codIncidencia = 8
            Case "Recargo ICP"
                codIncidencia = 9
            Case "Abonos/Rectificativas"
                codIncidencia = 10
            Case "Lectura mensual en cliente bimestral"
                codIncidencia = 11
            Case "Lectura inicial grabada"
                codIncidencia = 12
            Case "Potencia-Maxim-Tarifa <> Contrato"
                codIncidencia = 13
            Case "Ajuste de KWh"
                codIncidencia = 14
            Case "Alta Medida en Baja"
                codIncidencia = 15
            Case "Consumo Total diferente Consumos Individuales"
                codIncidencia = 16
            Case "Potencia <> Contrato"
                codIncidencia = 17
            Case "Maxim-Tarifa <> Contrato"
                codIncidencia = 18
            Case "Inspección-Lectura Adicional Existente"
                codIncidencia = 19
            Case "Fichero sin Medidas"
                codIncidencia = 20
            Case "Regularizadora"
                codIncidencia = 21
            Case "Complementaria"
                codIncidencia = 22
            Case "Reactiva en Tarifa no Aplicable"
                codIncidencia = 23
            Case "Cambio de Equipo"
                codIncidencia = 24
            Case "Autoconsumo <> Contrato"
                codIncidencia = 25
            Case "Coeficiente Reparto <> Existente"
                codIncidencia = 26
            Case "Consumos Periodo <> Calendario horas"
                codIncidencia = 27
            Case "Contador no Adaptado"
                codIncidencia = 28
            Case "Rectificativa-Lectura Adicional Existente"
                codIncidencia = 29
        End Select

        If ComboPeriodo.Text = "Todos" Then
            PeriodoFacturacion = ""
        Else
            For i = 0 To dtPeriodos.Rows.Count - 1
                If ComboPeriodo.Text = dtPeriodos.Rows(i)("Descripcion").ToString Then
                    PeriodoFacturacion = dtPeriodos.Rows(i)("Tipo")
                    Exit For
                End If
            Next
        End If

        ' Buttons are locked before the worker starts because RunWorkerAsync throws
        ' InvalidOperationException if the same BackgroundWorker is still busy.
        bloqueaBotones()

        CargarGridbg.RunWorkerAsync()
    End Sub
    Private Sub rbEnergia_CheckedChanged(sender As Object, e As EventArgs) Handles rbEnergia.CheckedChanged
        cbTipoFactura.Items.Clear()
        cbTipoFactura.Items.Add("Todos")
        cbTipoFactura.Items.Add("Normal")
        cbTipoFactura.Items.Add("Modificación de Contrato")
        cbTipoFactura.Items.Add("Inspección")
        cbTipoFactura.Items.Add("Baja de Contrato")
        cbTipoFactura.Text = "Todos"
    End Sub
    Private Sub rbVarios_CheckedChanged(sender As Object, e As EventArgs) Handles rbVarios.CheckedChanged
        cbTipoFactura.Items.Clear()
        cbTipoFactura.Items.Add("Todos")
        cbTipoFactura.Items.Add("Derechos de Contratación")
        cbTipoFactura.Items.Add("Depósito de Garantía")
        cbTipoFactura.Items.Add("Atenciones(verificaciones)")
        cbTipoFactura.Items.Add("Indemnización")
        cbTipoFactura.Items.Add("Intereses de demora")
        cbTipoFactura.Items.Add("Servicios")
        cbTipoFactura.Text = "Todos"
    End Sub

    ''' <summary>
    ''' Holds the union of the energy and varios lists, in a different order. Every label used in
    ''' the other two lists appears here once.
    ''' </summary>
    Private Sub rbTipoTodos_CheckedChanged(sender As Object, e As EventArgs) Handles rbTipoTodos.CheckedChanged
        cbTipoFactura.Items.Clear()
        cbTipoFactura.Items.Add("Todos")
        cbTipoFactura.Items.Add("Normal")
        cbTipoFactura.Items.Add("Modificación de Contrato")
        cbTipoFactura.Items.Add("Baja de Contrato")

        cbTipoFactura.Items.Add("Derechos de Contratación")
        cbTipoFactura.Items.Add("Depósito de Garantía")
        cbTipoFactura.Items.Add("Inspección")
        cbTipoFactura.Items.Add("Atenciones(verificaciones)")
        cbTipoFactura.Items.Add("Indemnización")
        cbTipoFactura.Items.Add("Intereses de demora")
        cbTipoFactura.Items.Add("Servicios")
        cbTipoFactura.Text = "Todos"
    End Sub
    ''' <summary>
    ''' Bookmark gives the current row's index, which is used to read that row's "Fichero" XML text
    ''' from the grid's data source. The text is parsed first, so malformed XML is reported in the
    ''' message box and no file is written.
    ''' </summary>
    Private Sub gridDatos_ButtonClick(sender As Object, e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles gridDatos.ButtonClick
        Try
            Dim Rowdatos As Integer = gridDatos.Bookmark
            Dim XmlFactura As XmlDocument = New XmlDocument
            ' A null resolver stops the parser from fetching external DTDs or entities referenced
            ' by the stored XML.
            XmlFactura.XmlResolver = Nothing
            XmlFactura.LoadXml(gridDatos.DataSource.Rows(Rowdatos).Item("Fichero"))
            ' Always writes to the same name, Factura.xml, in carpetaTemporal, overwriting
            ' whatever invoice was opened before.
            XmlFactura.Save(carpetaTemporal + "\" + "Factura" + ".xml")
            ' Starting a process with the .xml path relies on the shell opening the file with its
            ' associated program. The path is the file just saved.
            Dim proc As Process = New Process()
            With proc
                .StartInfo.FileName = carpetaTemporal + "\" + "Factura" + ".xml"
                .Start()
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub gridDatos_FetchCellStyle(sender As Object, e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles gridDatos.FetchCellStyle
        Try
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub btnSalir_Click(sender As Object, e As EventArgs) Handles btnSalir.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Uses the same selection capture as filtering but does not recompute PeriodoFacturacion, so
    ''' it keeps the value from the last filter run.
    ''' </summary>
    Private Sub btnProcesar_Click(sender As Object, e As EventArgs) Handles btnProcesar.Click
        Try

            accion = "Procesando..."
            lbCargando.Text = accion
            Panel10.Visible = True

            cbTipoFacturaText = cbTipoFactura.Text

            ' Same text-to-code table as in btnFiltrar_Click: "Todas" gives "%" and the named
            ' incidences give 1 to 29. Unmatched text keeps the prior code.
            Select Case cbTipoIncidencia.Text

                Case "Todas"
                    codIncidencia = "%"
                Case "Distribuidora origen inexistente"
                    codIncidencia = 1
                Case "Comercializadora destino inexistente"
                    codIncidencia = 2
                Case "Cups inexistente"
                    codIncidencia = 3
                Case "Cliente sin lecturas en el sistema"
                    codIncidencia = 4
                Case "Cliente con lectura anterior diferente"
                    codIncidencia = 5
                Case "Base + Iva <> Total"
                    codIncidencia = 6
                Case "Iva = 0"
                    codIncidencia = 7
                Case "Contador diferente al instalado"
                    codIncidencia = 8
                Case "Recargo ICP"
                    codIncidencia = 9
                Case "Abonos/Rectificativas"
                    codIncidencia = 10
                Case "Lectura mensual en cliente bimestral"
                    codIncidencia = 11
                Case "Lectura inicial grabada"
                    codIncidencia = 12
                Case "Potencia-Maxim-Tarifa <> Contrato"
                    codIncidencia = 13
                Case "Ajuste de KWh"
                    codIncidencia = 14
                Case "Alta Medida en Baja"
                    codIncidencia = 15
                Case "Consumo Total diferente Consumos Individuales"
                    codIncidencia = 16
                Case "Potencia <> Contrato"
                    codIncidencia = 17
                Case "Maxim-Tarifa <> Contrato"
                    codIncidencia = 18
                Case "Inspección-Lectura Adicional Existente"
                    codIncidencia = 19
                Case "Fichero sin Medidas"
                    codIncidencia = 20
                Case "Regularizadora"
                    codIncidencia = 21
                Case "Complementaria"
                    codIncidencia = 22
                Case "Reactiva en Tarifa no Aplicable"
                    codIncidencia = 23
                Case "Cambio de Equipo"
                    codIncidencia = 24
                Case "Autoconsumo <> Contrato"
                    codIncidencia = 25
                Case "Coeficiente Reparto <> Existente"
                    codIncidencia = 26
                Case "Consumos Periodo <> Calendario horas"
                    codIncidencia = 27
                Case "Contador no Adaptado"
                    codIncidencia = 28
                Case "Rectificativa-Lectura Adicional Existente"
                    codIncidencia = 29
            End Select

            bloqueaBotones()

            ' Starts processing only after codIncidencia and cbTipoFacturaText are assigned. Any
            ' exception thrown while starting is caught below and shown to the user.
            ProcesaFicherobg.RunWorkerAsync()


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class
