' Drives the invoice XML form's filter and process buttons, the invoice type lists, opening a grid
' row's XML, and reading per-company settings. Both button handlers turn the chosen incidence text
' into a code in codIncidencia ("%" for all). The filter button also turns the chosen period into
' PeriodoFacturacion. Each handler then shows the progress panel, locks the buttons and starts its
' own background worker. The settings functions query one column for a company and return 0 when
' there is no row or value, showing most errors in a message box.
Partial Public Class FacturasXml
    Inherits System.Windows.Forms.Form

    Private Sub btnFiltrar_Click(sender As Object, e As EventArgs) Handles btnFiltrar.Click
        ' The action text goes into the progress label and the panel is made visible before any
        ' work starts, so the user sees the message while the worker runs.
        accion = "Filtrando..."
        lbCargando.Text = accion
        Panel10.Visible = True

        ' The combo text is copied into a form field here, so the value is fixed at click time and
        ' not read from the control later.
        cbTipoFacturaText = cbTipoFactura.Text
        ' Each incidence text maps to a fixed number, for example "Iva = 0" gives 7 and "Ajuste de
        ' KWh" gives 14. "Todas" stores the string "%" instead, so codIncidencia must accept both
        ' text and numbers. There is no Case Else, so text not in the list keeps the code from the
        ' previous click.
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

        End Select


        If ComboPeriodo.Text = "Todos" Then
            PeriodoFacturacion = ""
        Else
            For periodo = 0 To dtPeriodos.Rows.Count - 1
                If ComboPeriodo.Text = dtPeriodos.Rows(periodo)("Descripcion").ToString Then
                    PeriodoFacturacion = dtPeriodos.Rows(periodo)("Tipo")
                    Exit For
                End If
            Next
        End If
        ' Buttons are locked before the worker starts. RunWorkerAsync throws if the same
        ' BackgroundWorker is still busy, so a second click must not reach it.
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
    ''' The list for all types holds every entry from both lists: the four energy types and the six
    ''' miscellaneous ones.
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

    Private Sub gridDatos_ButtonClick(sender As Object, e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles gridDatos.ButtonClick
        Try
            Dim i As Integer

            ' Bookmark is the grid's current row, and it is used directly as an index into the
            ' data source's Rows collection.
            i = gridDatos.Bookmark
            Dim xmlDoc As Xml.XmlDocument = New Xml.XmlDocument()
            ' With no resolver, loading the text does not fetch any external DTDs or entities it
            ' references.
            xmlDoc.XmlResolver = Nothing
            ' The Fichero column holds the invoice XML as text. Text that is not well-formed XML
            ' throws here, and the catch block below shows the message.
            xmlDoc.LoadXml(gridDatos.DataSource.Rows(i).Item("Fichero"))


            ' The XML is always written to the same file name in the temporary folder, so each
            ' click overwrites the file from the last one.
            xmlDoc.Save(carpetaTemporal & "\Factura.xml")


            ' Starting a process with the XML file as its file name hands the file to the program
            ' the system uses for that file type.
            Using Abrir As New Process
                With Abrir
                    .StartInfo.FileName = carpetaTemporal & "\Factura.xml"
                    .Start()
                End With
            End Using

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

    Private Sub btnProcesar_Click(sender As Object, e As EventArgs) Handles btnProcesar.Click
        Try
            accion = "Procesando..."
            lbCargando.Text = accion
            Panel10.Visible = True

            ' This is the same copy and the same incidence mapping as the filter button. The two
            ' Select Case lists must be changed together, or the two buttons will send different
            ' codes.
            cbTipoFacturaText = cbTipoFactura.Text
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

            End Select
            ' Unlike the filter button, this handler sets no billing period before starting its
            ' worker.
            bloqueaBotones()
            ProcesaFicherobg.RunWorkerAsync()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the access tariff code for a customer of the current company. An empty string means
    ''' no customer, no matching tariff (the left join yields DBNull), or a query error, which is
    ''' shown first.
    ''' </summary>
    Function getTarifaXML(ByVal abonado As String) As String
        Try

            ' The customer code is passed as a parameter, and the company code is inserted into
            ' the query text. The join matches the customer's TarifaPeaje against the tariff
            ' Codigo within the same company.
            Dim sqlComand As New SqlClient.SqlCommand("Select tarifas.TarifaXML from Abonados left join TarifasAccesoCNE as tarifas on Abonados.empresa = tarifas.Empresa and Abonados.TarifaPeaje = tarifas.Codigo where Abonados.empresa=" & CodigoEmpresa & " and Abonados.codabonado=@abonado", db)
            sqlComand.Parameters.AddWithValue("@abonado", abonado)
            Dim sqlconsulta As New SqlClient.SqlDataAdapter(sqlComand)
            Dim sqlConsultaBuilder As New SqlClient.SqlCommandBuilder(sqlconsulta)
            Dim dt As New DataTable
            sqlconsulta.Fill(dt)
            If dt.Rows.Count > 0 Then
                ' Only the first row is read, even if several rows match the customer code.
                getTarifaXML = dt.Rows(0)("TarifaXML").ToString
            Else
                getTarifaXML = ""
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
            getTarifaXML = ""
        End Try
    End Function
    ''' <summary>
    ''' Reads the NoGrabarLectura setting from ParametrosNetXML for the given company. On any error
    ''' the message is shown and Resume Next continues at the next statement. For example, if Fill
    ''' fails, dt stays empty and the function returns 0.
    ''' </summary>
    Function NoGrabarLectura(ByVal Empresa As Integer) As Integer
        On Error GoTo L0

        Dim sqlComand As New SqlClient.SqlCommand("select NoGrabarLectura from ParametrosNetXML where empresa=" & Empresa & "", db)
        Dim sqlconsulta As New SqlClient.SqlDataAdapter(sqlComand)
        Dim sqlConsultaBuilder As New SqlClient.SqlCommandBuilder(sqlconsulta)
        Dim dt As New DataTable
        sqlconsulta.Fill(dt)

        ' The result is set to 0 first, so an empty table or a null value returns 0.
        NoGrabarLectura = 0
        If dt.Rows.Count <> 0 Then
            ' A database null is not Nothing, so it is tested for separately and leaves the
            ' result at 0.
            If Not dt(0)("NoGRabarLectura") Is Nothing AndAlso dt(0)("NoGRabarLectura") IsNot DBNull.Value Then
                NoGrabarLectura = dt(0)("NoGRabarLectura")
            End If
        End If


        dt.Dispose()


        ' Exit Function is needed here so the normal path does not fall through into the L0
        ' handler and show a message.
        Exit Function

L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Function
    ''' <summary>
    ''' Reads the setting from the Empresa table, using the form's CodigoEmpresa field instead of a
    ''' parameter. It uses the same error handling and the same 0 default as the other settings
    ''' functions.
    ''' </summary>
    Function F1SepararPotenciaMax() As Integer
        On Error GoTo L0

        Dim sqlComand As New SqlClient.SqlCommand("select F1SepararPotenciaMax from Empresa where codigoempresa=" & CodigoEmpresa & "", db)
        Dim sqlconsulta As New SqlClient.SqlDataAdapter(sqlComand)
        Dim sqlConsultaBuilder As New SqlClient.SqlCommandBuilder(sqlconsulta)
        Dim dt As New DataTable
        sqlconsulta.Fill(dt)

        F1SepararPotenciaMax = 0
        If dt.Rows.Count <> 0 Then
            If Not dt(0)("F1SepararPotenciaMax") Is Nothing And dt(0)("F1SepararPotenciaMax") IsNot DBNull.Value Then F1SepararPotenciaMax = dt(0)("F1SepararPotenciaMax")
        End If


        dt.Dispose()


        Exit Function

L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Function
    ''' <summary>
    ''' Reads the AltasDirectas setting from ParametrosNetXML for the given company. It returns 0
    ''' when there is no row or the value is null, and after an error message it continues with the
    ''' next statement.
    ''' </summary>
    Function AltasDirectas(ByVal Empresa As Integer) As Integer
        On Error GoTo L0

        Dim sqlComand As New SqlClient.SqlCommand("select AltasDirectas from ParametrosNetXML where empresa=" & Empresa & "", db)
        Dim sqlconsulta As New SqlClient.SqlDataAdapter(sqlComand)
        Dim sqlConsultaBuilder As New SqlClient.SqlCommandBuilder(sqlconsulta)
        Dim dt As New DataTable
        sqlconsulta.Fill(dt)

        AltasDirectas = 0
        If dt.Rows.Count <> 0 Then
            If Not dt(0)("AltasDirectas") Is Nothing AndAlso dt(0)("AltasDirectas") IsNot DBNull.Value Then
                AltasDirectas = dt(0)("AltasDirectas")
            End If
        End If


        dt.Dispose()


        Exit Function

L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Function
    ''' <summary>
    ''' Reads the NoCompararFecha setting from ParametrosNetXML for the given company. It uses the
    ''' same 0 default and the same error handling as AltasDirectas.
    ''' </summary>
    Function NoCompararFecha(ByVal Empresa As Integer) As Integer
        On Error GoTo L0

        Dim sqlComand As New SqlClient.SqlCommand("select NoCompararFecha from ParametrosNetXML where empresa=" & Empresa & "", db)
        Dim sqlconsulta As New SqlClient.SqlDataAdapter(sqlComand)
        Dim sqlConsultaBuilder As New SqlClient.SqlCommandBuilder(sqlconsulta)
        Dim dt As New DataTable
        sqlconsulta.Fill(dt)

        NoCompararFecha = 0
        If dt.Rows.Count <> 0 Then
            If Not dt(0)("NoCompararFecha") Is Nothing AndAlso dt(0)("NoCompararFecha") IsNot DBNull.Value Then
                NoCompararFecha = dt(0)("NoCompararFecha")
            End If
        End If


        dt.Dispose()


        Exit Function

L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Function
    ''' <summary>
    ''' Reads the CrearContador setting from ParametrosNetXML for the given company. Its L0 handler
    ''' shows no message, so errors pass silently. If the query fails, the result stays at 0.
    ''' </summary>
    Function CrearContador(ByVal Empresa As Integer) As Integer
        On Error GoTo L0

        Dim sqlComand As New SqlClient.SqlCommand("select CrearContador from ParametrosNetXML where empresa=" & Empresa & "", db)
        Dim sqlconsulta As New SqlClient.SqlDataAdapter(sqlComand)
        Dim sqlConsultaBuilder As New SqlClient.SqlCommandBuilder(sqlconsulta)
        Dim dt As New DataTable
        sqlconsulta.Fill(dt)

        CrearContador = 0
        If dt.Rows.Count <> 0 Then
            If Not dt(0)("CrearContador") Is Nothing Then
                CrearContador = dt(0)("CrearContador")
            End If
        End If


        dt.Dispose()


        Exit Function

L0:
        Resume Next
    End Function
End Class
