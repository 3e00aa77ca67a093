Imports System.Windows.Forms
Imports SybeVio.AcuerdoNivelServicio.Services
Imports IxveVex.DAConexiones
Imports IxveVex.UtilidadFicheros
Imports IxveVex.UtilidadesVarias
Imports C1.Win.C1TrueDBGrid
Imports System.Xml

Partial Public Class FacturasXmlTD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies the current filter choices into the form fields cbTipoFacturaText, codIncidencia and
    ''' PeriodoFacturacion on the UI thread, then locks the buttons and starts CargarGridbg.
    ''' btnProcesar_Click sets the same fields except PeriodoFacturacion, so whichever button was
    ''' clicked last decides their values.
    ''' </summary>
    Private Sub btnFiltrar_Click(sender As System.Object, e As System.EventArgs) Handles btnFiltrar.Click

        ' accion is a form field as well as the label text, and btnProcesar_Click sets it to
        ' "Procesando...", so it records which of the two operations was started last.
        accion = "Filtrando..."
        lbCargando.Text = accion
        Panel10.Visible = True
        cbTipoFacturaText = cbTipoFactura.Text
        ' There is no Case Else, so text that matches no case leaves codIncidencia with its value
        ' from the previous click.
        Select Case cbTipoIncidencia.Text
            ' "Todas" is the only choice that stores text, the string "%". Every other choice
            ' stores a number from 1 to 29.
            Case "Todas"
                codIncidencia = "%"
            ' These numbers are the incident codes kept in FacturasXML. ImportaDefecto writes 1, 2
            ' and 3 for a missing distributor, retailer or CUPS, and writes 10, 21 and 22 from the
            ' invoice type, so those texts must keep these values.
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
                ' Exit For makes the first matching row win, so two rows with the same Descripcion
                ' always give the earlier row's Tipo.
                If ComboPeriodo.Text = dtPeriodos.Rows(i)("Descripcion").ToString Then
                    PeriodoFacturacion = dtPeriodos.Rows(i)("Tipo")
                    Exit For
                End If
            Next
        End If

        bloqueaBotones()

        ' RunWorkerAsync throws InvalidOperationException if this worker is still busy. No Try
        ' surrounds this call, so that error would go unhandled.
        Me.CargarGridbg.RunWorkerAsync()

    End Sub

    Private Sub rbEnergia_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbEnergia.CheckedChanged
        cbTipoFactura.Items.Clear()
        cbTipoFactura.Items.Add("Todos")
        cbTipoFactura.Items.Add("Normal")
        cbTipoFactura.Items.Add("Modificación de Contrato")
        cbTipoFactura.Items.Add("Inspección")
        cbTipoFactura.Items.Add("Baja de Contrato")
        cbTipoFactura.Text = "Todos"
    End Sub

    ''' <summary>
    ''' These are the subtypes ImportaDefecto stores with type Varios, for Item04, Item05 and Item07
    ''' to Item10.
    ''' </summary>
    Private Sub rbVarios_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbVarios.CheckedChanged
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
    ''' This list joins the Energia and Varios subtypes in a different order, so every subtype can
    ''' be chosen while no single type is selected.
    ''' </summary>
    Private Sub rbTipoTodos_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbTipoTodos.CheckedChanged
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
    ''' Writes the XML stored in the clicked row to carpetaTemporal and then opens that copy in the
    ''' program registered for .xml. Any failure, from reading the row to starting the process, is
    ''' reported in one message box.
    ''' </summary>
    Private Sub gridDatos_ButtonClick(sender As Object, e As ColEventArgs) Handles gridDatos.ButtonClick

        Try
            ' Bookmark is used directly as the row index into the DataSource table.
            Dim fila As Integer = gridDatos.Bookmark

            Dim nuevoXML As New XmlDocument() 'creamos un nuevo xml en memoria

            ' DataSource is late-bound, and its Fichero column must hold XML text. Malformed XML
            ' throws here and the error is shown in the message box.
            nuevoXML.LoadXml(gridDatos.DataSource.Rows(fila).Item("Fichero"))

            ' Every click writes to the same file name, so this overwrites the invoice opened
            ' before.
            nuevoXML.Save(carpetaTemporal & "\Factura.xml")

            ' Opening a document this way needs StartInfo.UseShellExecute to be True. That is the
            ' .NET Framework default, and the property is not set here.
            Dim p As New Process()

            With p
                ' Starting a process on the .xml path opens it with the program Windows associates
                ' with .xml files.
                .StartInfo.FileName = carpetaTemporal & "\Factura.xml"
                ' Start returns as soon as the viewer is launched, and nothing waits for it to
                ' close.
                .Start()
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    Private Sub gridDatos_FetchCellStyle(sender As Object, e As FetchCellStyleEventArgs) Handles gridDatos.FetchCellStyle

        Try

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    Private Sub btnSalir_Click(sender As System.Object, e As System.EventArgs) Handles btnSalir.Click
        Close()
    End Sub

    ''' <summary>
    ''' Unlike Filtrar, this does not recompute PeriodoFacturacion, so the period from the last
    ''' filter is still in use.
    ''' </summary>
    Private Sub btnProcesar_Click(sender As System.Object, e As System.EventArgs) Handles btnProcesar.Click

        Try
            accion = "Procesando..."
            lbCargando.Text = accion
            Panel10.Visible = True
            cbTipoFacturaText = cbTipoFactura.Text
            ' Text that matches no case in this list keeps the incidence
            ' code from the previous click.
            Select Case cbTipoIncidencia.Text
                ' This case list copies the one in btnFiltrar_Click. A text or code changed in one
                ' list must also be changed in the other, or the two buttons give different codes
                ' for the same choice.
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

            ' Here the Try catches the exception thrown when the worker is busy and shows it in a
            ' message box.
            Me.ProcesaFicherobg.RunWorkerAsync()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class
