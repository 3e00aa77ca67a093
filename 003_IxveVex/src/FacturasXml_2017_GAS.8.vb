

Partial Public Class FacturasXml_2017_GAS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Processes the files listed in the grid with the gas screen's steps (see ProcesoFicherosF1),
    ''' using this screen's settings, tariff lookup and first-reading store. A file is processed
    ''' only while it still reads
    ''' as a gas invoice message (cabecera and factura tables).
    ''' </summary>
    Public Sub ProcesaFicheroXML()
        Try
            If gridDatos.DataSource.Rows.count <> 0 Then
                ProcesarFicherosF1(gridDatos.DataSource, AddressOf LeerLecturaGas, AddressOf EsFicheroDeEstaVersion, AddressOf AjustesFila,
                                   Function(c) getTarifaXML(c.ToString, False, False), Sub(t, r) GrabarLecturasIniciales(t), True)
                Me.CargaGrid()
                MessageBox.Show("Proceso Completado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            Else
                MessageBox.Show("No hay ficheros para procesar en el grid", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Function EsFicheroDeEstaVersion(ByVal xml As String) As Boolean
        Try
            Dim ds As New DataSet
            Using lector As New System.Xml.XmlTextReader(New IO.StringReader(xml))
                lector.XmlResolver = Nothing
                ds.ReadXml(lector)
            End Using
            Return ds.Tables.Contains("cabecera") AndAlso ds.Tables.Contains("factura")
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>This screen's settings for one grid row, as ProcesarFicherosF1 reads them.</summary>
    Private Function AjustesFila(ByVal r As DataRow) As AjustesF1
        Dim a As New AjustesF1
        a.NoGrabarLectura = NoGrabarLectura(CodigoEmpresa)
        a.NoCompararFecha = NoCompararFecha(CodigoEmpresa)
        a.NoCompararLectura = NoCompararLectura(CodigoEmpresa)
        a.CrearContador = CrearContador(CodigoEmpresa)
        a.AltasDirectas = AltasDirectas(CodigoEmpresa)
        Return a
    End Function

End Class
