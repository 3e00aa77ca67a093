Imports System.IO

''' <summary>
''' Interactive twin of option 58 (worker bgExportaLiqui): the settlement costs of a client for a
''' year and period, from Liquidaciones.CargarCostesDataSet, saved with ExcelDataSet into
''' LiquidacionesPassPool\ under the name option 58 gives, and opened. A close code (Cierre) makes
''' the settlement read the historic prices, as option 58's fifth field does. As option 58, the
''' settlement is kept in FACTURASCLIENTESLIQUIDACIONES and the reasons the settlement writes in
''' logErroresExportaLiqui go to LiquidacionesPassPool\Erroneas\ and are shown.
''' </summary>
Public Class frmExportaExcelLiquidacion

    Private Sub Exportar_Click(sender As Object, e As EventArgs) Handles Exportar.Click
        Try
            If Not IsNumeric(txtCliente.Text) Or Not IsNumeric(txtAño.Text) Or Not IsNumeric(txtMes.Text) Then
                MessageBox.Show("Introduzca cliente, año y periodo", "Welnerio")
                Exit Sub
            End If
            ' The same module fields option 58 fills from its command line.
            cliente = txtCliente.Text
            año = txtAño.Text
            mes = txtMes.Text
            FacturaLiqui = txtFactura.Text
            CierreLiqui = txtCierre.Text
            Me.Cursor = Cursors.WaitCursor
            logErroresExportaLiqui = ""
            Dim dsTablas As DataSet = Liquidaciones.CargarCostesDataSet(CInt(cliente), CInt(año), CInt(mes))
            Me.Cursor = Cursors.Default
            MostrarErrores()
            If dsTablas Is Nothing OrElse dsTablas.Tables.Count = 0 Then
                MessageBox.Show("No hay datos de liquidación para exportar", "Welnerio")
                Exit Sub
            End If
            Directory.CreateDirectory(AppPath(True) & "LiquidacionesPassPool\")
            GrabarLiquidacion(dsTablas)
            Dim archivoSalida As String = AppPath(True) & "LiquidacionesPassPool\" &
                                          "Liquidacion_" & cliente & "_" & FacturaLiqui & "_" &
                                          Format(Now, "yyyyMMdd_HHmm") & "_" & CierreLiqui & ".xlsx"
            ExcelDataSet(dsTablas, archivoSalida, True)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Option 58's step 1: the settlement as XML in FACTURASCLIENTESLIQUIDACIONES, inserted, or
    ''' updated when the insert fails; as there, a failure of both is not reported.
    ''' </summary>
    Private Sub GrabarLiquidacion(ByVal dsTablas As DataSet)
        Try
            dsTablas.DataSetName = "Liquidacion_" & cliente & "_" & año & "_" & mes
            Dim doc As New System.Xml.XmlDocument()
            doc.LoadXml(dsTablas.GetXml())
            Dim CmdXml As New SqlClient.SqlCommand("INSERT INTO FACTURASCLIENTESLIQUIDACIONES (EMPRESA,CLIENTE,AÑO,MES,LIQUIDACION,NUMFACTURA) VALUES (@EMPRESA,@CLIENTE,@AÑO,@MES,@LIQUIDACION,@FACTURA)", db)
            CmdXml.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            CmdXml.Parameters.Add("@CLIENTE", SqlDbType.Int).Value = cliente
            CmdXml.Parameters.Add("@AÑO", SqlDbType.Int).Value = año
            CmdXml.Parameters.Add("@MES", SqlDbType.Int).Value = mes
            CmdXml.Parameters.Add("@FACTURA", SqlDbType.Int).Value = FacturaLiqui
            CmdXml.Parameters.Add("@LIQUIDACION", SqlDbType.Xml).Value = Datos.Serialize(New System.Xml.Serialization.XmlSerializer(doc.GetType), doc, System.Text.Encoding.Unicode)
            If db.State <> ConnectionState.Open Then db.Open()
            Try
                CmdXml.ExecuteNonQuery()
            Catch ex As Exception
                CmdXml.CommandText = "UPDATE FACTURASCLIENTESLIQUIDACIONES SET LIQUIDACION=@LIQUIDACION WHERE EMPRESA=@EMPRESA AND CLIENTE=@CLIENTE AND AÑO=@AÑO AND MES=@MES AND NUMFACTURA=@FACTURA "
                CmdXml.ExecuteNonQuery()
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The reasons the settlement wrote in logErroresExportaLiqui, saved as option 58 saves them
    ''' (LiquidacionesPassPool\Erroneas\Liquidacion_cliente_factura_fecha.txt) and shown.
    ''' </summary>
    Private Sub MostrarErrores()
        If logErroresExportaLiqui.Trim() = "" Then Exit Sub
        Directory.CreateDirectory(AppPath(True) & "LiquidacionesPassPool\Erroneas")
        File.WriteAllText(AppPath(True) & "LiquidacionesPassPool\Erroneas\Liquidacion_" & cliente & "_" & FacturaLiqui & "_" & Format(Now, "yyyyMMdd_HHmm") & ".txt", logErroresExportaLiqui)
        MessageBox.Show(logErroresExportaLiqui, "Welnerio")
    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Me.Close()
    End Sub

    Private Sub txtCliente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCliente.KeyPress, txtAño.KeyPress, txtMes.KeyPress, txtFactura.KeyPress
        If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
    End Sub
End Class
