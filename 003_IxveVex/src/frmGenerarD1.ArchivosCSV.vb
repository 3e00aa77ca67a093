Imports System.IO

Partial Public Class frmGenerarD1
    Inherits Form

    ''' <summary>
    ''' Records one generated XML for upload: a row in the upload table (saved at once into the
    ''' company/user scratch table that frmFTPBloque reads through TablaXML) and one line in each
    ''' request CSV, in the header layout written by btnGenerar_Click. Tipo 1 writes to the new
    ''' request CSVs, any other value to the Modif ones. The remote path is the retailer's folder
    ''' under the company's RutaFtp. The last three arguments are counters the only caller passes
    ''' as 0; they are not written anywhere.
    ''' </summary>
    Private Sub GuardarArchivoCV(ByVal tabla As DataTable, ByVal rutaArchivo As String, ByVal tipo As Integer, ByVal row As Object,
                                 ByVal carpetaComercializadora As String, ByVal codigoSolicitud As String, ByVal reeEmisora As String,
                                 ByVal reeDestino As String, ByVal cups As String, ByVal codigoProceso As String, ByVal codigoPaso As String,
                                 ByVal secuenciaSolicitud As String, ByVal contador1 As Integer, ByVal contador2 As Integer, ByVal contador3 As Integer)
        Try
            Dim nombre As String = Path.GetFileName(rutaArchivo.Replace("\", "/"))
            Dim fila As DataRow = tabla.NewRow
            fila("UrlFTP") = ServidorFtp
            fila("RutaRemota") = RutaFtp & "/" & carpetaComercializadora & "/" & nombre
            fila("RutaLocal") = rutaArchivo
            fila("UsuarioFTP") = UsuarioFTP
            fila("PasswordFTP") = PasswordFTP
            fila("CodigoSolicitud") = codigoSolicitud
            fila("REEEEmisora") = reeEmisora
            fila("REEEDestino") = reeDestino
            fila("CUPS") = cups
            fila("CodigoProceso") = codigoProceso
            fila("CodigoPaso") = codigoPaso
            fila("SecuenciaSolicitud") = secuenciaSolicitud
            tabla.Rows.Add(fila)
            daSubirFtp.Update(tabla)

            Dim ahora As String = Format(Now, "yyyy-MM-dd HH:mm:ss")
            Dim lineaSolicitud As String = ";" & codigoSolicitud & ";" & ahora & ";" & cups & ";a;Aceptada;" & ahora & ";" & reeEmisora & ";c"
            Dim lineaStep As String = ";" & codigoSolicitud & ";;" & reeEmisora & ";" & reeDestino & ";" & codigoProceso & ";" & codigoPaso & ";" & secuenciaSolicitud & ";;;" & nombre & ";" & Guid.NewGuid.ToString & ";"
            If tipo = 1 Then
                oSWCSV.WriteLine(lineaSolicitud)
                oSWCSVStep.WriteLine(lineaStep)
            Else
                oSWCSVModif.WriteLine(lineaSolicitud)
                oSWCSVStepModif.WriteLine(lineaStep)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Uploads the four request CSVs to the company's server through frmFTP, as
    ''' FrmPDFBloque.SubirCSV does: each file is first deleted remotely and then uploaded.
    ''' </summary>
    Private Sub SubirCSV()
        Try
            UrlFTP = ServidorFtp
            For Each fichero As String In New String() {RutaCSVStep, RutaCSV, RutaCSVStepModif, RutaCSVModif}
                RutaRemota = "/actualizardatos/ficheros/" & Path.GetFileName(fichero.Replace("\", "/"))
                RutaLocal = fichero
                TipoOperacion = TiposOperacion.Borrar
                frmFTP.ShowDialog()
                TipoOperacion = TiposOperacion.Subir
                frmFTP.ShowDialog()
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Frees what the quarterly report's long loop leaves behind: a full collection with
    ''' finalizers, then on Windows the working-set trim through SetProcessWorkingSetSize.
    ''' </summary>
    Private Sub LiberarMemoria()
        Try
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                SetProcessWorkingSetSize(Process.GetCurrentProcess().Handle, -1, -1)
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
