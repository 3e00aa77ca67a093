' Handles the filter and process buttons, the invoice-type radio buttons and the grid's button
' column on an invoice-XML form, and reads two values from the database. Each of the two buttons
' turns the chosen invoice type and incidence type into form-level fields such as
' cbTipoFacturaText and codIncidencia. The filter button also sets PeriodoFacturacion. Each button
' then starts its own BackgroundWorker (CargarGridbg or ProcesaFicherobg), and those fields are
' set before the worker starts. The radio buttons rebuild the cbTipoFactura list that these
' handlers read. getTarifaXML and NoGrabarLectura each read one value through the shared db
' connection.
Imports System.Xml
Imports System.Data.SqlClient

Partial Public Class FacturasXml2017
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Control values are copied into fields here on the UI thread, before RunWorkerAsync starts
    ''' work that runs on another thread.
    ''' </summary>
    Private Sub btnFiltrar_Click(sender As Object, e As EventArgs) Handles btnFiltrar.Click
        accion = "Filtrando..."
        lbCargando.Text = accion
        Panel10.Visible = True

        cbTipoFacturaText = cbTipoFactura.Text

        ' Maps the incidence text to a code: "%" for "Todas", otherwise 1 to 26 in list order,
        ' e.g. "Iva = 0" gives 7. So codIncidencia holds either a string or a number. If the text
        ' matches no Case, codIncidencia keeps the value from the previous run.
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
        End Select

        If ComboPeriodo.Text = "Todos" Then
            PeriodoFacturacion = ""
        Else
            ' A linear search that stops at the first matching Descripcion. If nothing matches,
            ' PeriodoFacturacion keeps its previous value.
            For i = 0 To dtPeriodos.Rows.Count - 1
                If ComboPeriodo.Text = dtPeriodos.Rows(i).Item("Descripcion").ToString Then
                    PeriodoFacturacion = dtPeriodos.Rows(i).Item("Tipo")
                    Exit For
                End If
            Next
        End If

        ' RunWorkerAsync throws if CargarGridbg is still busy. This handler has no Try, so that
        ' exception is not caught here.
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

            ' The grid Bookmark is used as a row index into the DataSource table, whose "Fichero"
            ' column holds the invoice XML as text.
            Dim nrow As Integer = gridDatos.Bookmark
            Dim doc As New XmlDocument
            ' LoadXml throws on malformed XML. The Catch below shows that message, and no file is
            ' written or opened.
            doc.LoadXml(CType(gridDatos.DataSource.Rows(nrow).Item("Fichero"), String))
            ' Uses the same file name on every click, so each click overwrites the previously
            ' opened invoice.
            doc.Save(carpetaTemporal & "\Factura.xml")
            Dim p As New Process
            With p
                ' The saved file path, not an executable, is given to Process.Start.
                .StartInfo.FileName = carpetaTemporal & "\Factura.xml"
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
    ''' Fills codIncidencia with the same mapping as btnFiltrar_Click. PeriodoFacturacion is not
    ''' recomputed here, so it keeps the value from the last filter.
    ''' </summary>
    Private Sub btnProcesar_Click(sender As Object, e As EventArgs) Handles btnProcesar.Click
        Try
            accion = "Procesando..."
            lbCargando.Text = accion
            Panel10.Visible = True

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
            End Select

            bloqueaBotones()
            ' Unlike the filter handler, a failure here, including RunWorkerAsync on a busy
            ' worker, is caught and shown.
            ProcesaFicherobg.RunWorkerAsync()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the subscriber by CodigoEmpresa and code, and left-joins TarifasAccesoCNE on
    ''' company and TarifaPeaje to get that tariff's TarifaXML text.
    ''' </summary>
    Public Function getTarifaXML(ByVal abonado As String) As String
        Try
            Dim comando As SqlCommand = New SqlCommand("Select tarifas.TarifaXML from Abonados left join TarifasAccesoCNE as tarifas on Abonados.empresa = tarifas.Empresa and Abonados.TarifaPeaje = tarifas.Codigo where " &
                "Abonados.empresa=@empresa and Abonados.codabonado=@abonado", db)
            comando.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            comando.Parameters.AddWithValue("@abonado", abonado)
            Dim registros As SqlDataAdapter = New SqlDataAdapter(comando)
            Dim Registrosbd As SqlCommandBuilder = New SqlCommandBuilder(registros)
            Dim DtSql As DataTable = New DataTable
            registros.Fill(DtSql)
            ' Only the first row is used. Because of the left join, a subscriber with no matching
            ' tariff row still returns a row, and its DBNull TarifaXML becomes "" through
            ' ToString.
            If DtSql.Rows.Count > 0 Then Return DtSql.Rows(0).Item("TarifaXML").ToString
            ' "" means no subscriber or no tariff. A failed query is passed on to the caller.
            Return ""
        Catch ex As Exception
            ' A bare Throw rethrows the exception with its original stack trace intact.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the NoGrabarLectura setting from ParametrosNetXML for the given company. It returns
    ''' 0 when there is no row, when the value is null, or when the read fails.
    ''' </summary>
    Function NoGrabarLectura(ByVal Empresa As Integer) As Integer

        ' On any error the message is shown and execution resumes at the next statement. For
        ' example, if Fill fails the table stays empty, the row check is skipped, and the initial
        ' 0 is returned.
        On Error GoTo L0

        Dim ComandoSql As SqlCommand
        Dim RegistrosSql As SqlDataAdapter
        Dim RegistrosBds As SqlCommandBuilder
        Dim DtSql As DataTable
        NoGrabarLectura = 0
        ComandoSql = New SqlCommand("select NoGrabarLectura from ParametrosNetXML where empresa=" & Empresa & "", db)
        RegistrosSql = New SqlDataAdapter(ComandoSql)
        RegistrosBds = New SqlCommandBuilder(RegistrosSql)
        DtSql = New DataTable

        ' Fill opens and closes db itself when the connection is closed.
        RegistrosSql.Fill(DtSql)

        If DtSql.Rows.Count <> 0 Then
            ' The column name's casing differs from the query. DataTable column lookup falls back
            ' to a case-insensitive match, so the value is still found.
            If DtSql(0).Item("NoGRabarLectura") IsNot DBNull.Value Then
                NoGrabarLectura = DtSql(0).Item("NoGRabarLectura")
            End If
        End If

        DtSql.Dispose()
        Exit Function

L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next


    End Function
End Class
