' Imports XML billing files from the folder in carpetaXML into the FacturasXML table, adding one
' row for each file whose invoice is not already registered, and files a copy of each file into
' dated subfolders. ImportaDefecto lists the top-level .xml files and asks for confirmation. For
' each file it reads the raw text and deserializes it into a Facturacion2017.MensajeFacturacion.
' It then checks for a duplicate invoice, validates the emitter, receiver and CUPS against lookup
' tables, and inserts the row with an incidence code and text taken from IncidenciasXMLFacturas,
' which is loaded once before the loop. It uses the connection db and form fields such as
' textoIncidencias, numImportados and NumeroFacturasF1Existente, and ends by refreshing the grid
' through CargaGrid.
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Linq
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip
Imports Ionic.Zip
Imports Utilidades.Cadenas.XmlUtiles
Imports System.Data.SqlTypes

Partial Public Class FacturasXml2017
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs one whole import pass. erroresImportacion ends True if the user declines, if any file
    ''' cannot be read as the expected message, or if an unexpected exception stops the pass.
    ''' NumeroFacturasF1Existente is reset at the start so the closing summary counts only this
    ''' pass's duplicates.
    ''' </summary>
    Private Sub ImportaDefecto()
        Try
            NumeroFacturasF1Existente = 0
            erroresImportacion = False

            ' The connection must be open before any of the commands below run, because every
            ' query in the loop uses db directly.
            Datos.conectar()
            Dim RutaCarpeta As String
            RutaCarpeta = carpetaXML

            ' The ListBox serves only as a list of path strings and is never shown. Its item count
            ' drives both the empty-folder message and the confirmation prompt.
            Dim ListaFich As New ListBox
            ListaFich.Items.Clear()
            ' Only files directly inside the folder that match *.xml are picked up; subfolders are
            ' not searched.
            For Each foundFile As String In My.Computer.FileSystem.GetFiles(RutaCarpeta, FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                ListaFich.Items.Add(foundFile)
            Next

            Dim numFicheros As Integer
            numFicheros = ListaFich.Items.Count

            If ListaFich.Items.Count = 0 Then
                MessageBox.Show("No hay ficheros en esta ruta", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            Else
                ' Answering No skips the whole loop and marks the pass as having errors, but the
                ' grid is still reloaded further down.
                If MessageBox.Show("¿Desea importar " & ListaFich.Items.Count & " ficheros?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then

                    ' The incidence catalogue is read once per pass. The DataView is then filtered
                    ' by Codigo for each check to fetch the matching Texto.
                    Dim da As New SqlCommand("SELECT * FROM IncidenciasXMLFacturas", db)
                    Dim ad As New SqlDataAdapter(da)
                    Dim cb As New SqlCommandBuilder(ad)
                    Dim dt As New DataTable
                    ad.Fill(dt)
                    Dim dv As New DataView(dt)

                    For i As Integer = 0 To ListaFich.Items.Count - 1

                        ' Each file is handled independently. A failure inside the inner Try only
                        ' skips that file and continues with the next one.
                        Dim fich As New System.IO.FileInfo(ListaFich.Items(i).ToString)

                        Dim sqlXML As SqlXml 'system.Data.SqlTypes
                        Dim nombreFichero As String
                        Dim fechaFichero As DateTime
                        Dim estadoSolicitud As String
                        Dim sinErrores As Boolean
                        sinErrores = True
                        ' textoIncidencias is a field shared with the rest of the form, so it is
                        ' cleared here to keep one file's messages out of the next file's row.
                        textoIncidencias = ""

                        Dim lectorXml As New XmlTextReader(fich.FullName)
                        ' With no resolver, the reader does not fetch external resources
                        ' referenced by the document, such as DTDs.
                        lectorXml.XmlResolver = Nothing
                        Dim xmlData As String = Nothing

                        Dim xmlContent As New Facturacion2017.MensajeFacturacion
                        Dim xmlHelper As New XmlHelper

                        Try
                            ' The whole file is read into xmlData here. The same text is stored in
                            ' the fichero column. A file that is not well-formed XML is reported
                            ' and skipped below like one that does not deserialize.
                            Try
                                sqlXML = New SqlXml(lectorXml)
                                xmlData = sqlXML.Value()
                            Finally
                                ' Closing in Finally releases the file handle even when parsing
                                ' throws, so the file can still be loaded again later for filing.
                                lectorXml.Close()
                            End Try
                            sqlXML = Nothing
                            xmlContent = xmlHelper.Deserialize(New XmlSerializer(New Facturacion2017.MensajeFacturacion().GetType), xmlData)
                        Catch ex As Exception
                            ' The message names the file, and sinErrores=False keeps the rest of
                            ' the per-file work from touching the database.
                            MessageBox.Show("El fichero " & fich.Name & " no es el tipo de fichero esperado.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            sinErrores = False
                            erroresImportacion = True
                        End Try

                        If sinErrores = True Then

                            Dim motivoFactura As Facturacion2017.MotivoFacturacion

                            motivoFactura = New Facturacion2017.MotivoFacturacion

                            nombreFichero = fich.Name

                            Dim cups, empresaDestino As String
                            Dim numFactura As String

                            ' Only the first invoice of whichever list is present is used.
                            ' FacturaATR takes precedence, and OtrasFacturas is read only when
                            ' there is no ATR list.
                            If Not xmlContent.Facturas.FacturaATR Is Nothing Then
                                numFactura = xmlContent.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.CodigoFiscalFactura
                            Else
                                numFactura = xmlContent.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.CodigoFiscalFactura
                            End If

                            ' This variable holds the emitter code from the header, and that value
                            ' is what gets matched and stored as codEmisora.
                            empresaDestino = xmlContent.Cabecera.CodigoREEEmpresaEmisora
                            cups = xmlContent.Cabecera.CUPS


                            Dim factura As String
                            ' An invoice counts as a duplicate when the same company already has a
                            ' row with the same invoice number and emitter code. ExecuteScalar
                            ' returns Nothing when there is no such row, which sends the file down
                            ' the import branch.
                            Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("Select * from FacturasXML where Empresa=@empresa and NumFactura = @numFac and codEmisora=@codEmisora", db)
                            cmd.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = numFactura
                            cmd.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = empresaDestino
                            cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa

                            factura = cmd.ExecuteScalar()

                            If factura Is Nothing Then

                                Dim tipoFactura As String
                                Dim fechaFactura As DateTime

                                If Not xmlContent.Facturas.FacturaATR Is Nothing Then
                                    ' Reason and invoice date are taken from the same list chosen
                                    ' at the invoice-number step, so all three values describe the
                                    ' same invoice.
                                    motivoFactura = xmlContent.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.MotivoFacturacion
                                    fechaFactura = xmlContent.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.FechaFactura
                                Else
                                    motivoFactura = xmlContent.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.MotivoFacturacion
                                    fechaFactura = xmlContent.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.FechaFactura
                                End If

                                Dim codTipoFactura As String

                                ' The reason enum is matched by its member name. Each name maps to
                                ' a broad type, either Energia or Varios, and a descriptive label.
                                ' Item06 and Item11 both give Energia and Inspección, and any
                                ' unlisted value gives Sin tipo with label 00.
                                Select Case motivoFactura.ToString
                                    Case "Item01"
                                        tipoFactura = "Energia"
                                        codTipoFactura = "Normal"
                                    Case "Item02"
                                        tipoFactura = "Energia"
                                        codTipoFactura = "Modificación de Contrato"
                                    Case "Item03"
                                        tipoFactura = "Energia"
                                        codTipoFactura = "Baja de Contrato"
                                    Case "Item04"
                                        tipoFactura = "Varios"
                                        codTipoFactura = "Derechos de Contratación"
                                    Case "Item05"
                                        tipoFactura = "Varios"
                                        codTipoFactura = "Depósito de Garantía"
                                    Case "Item06"
                                        tipoFactura = "Energia"
                                        codTipoFactura = "Inspección"
                                    Case "Item07"
                                        tipoFactura = "Varios"
                                        codTipoFactura = "Atenciones(verificaciones)"
                                    Case "Item08"
                                        tipoFactura = "Varios"
                                        codTipoFactura = "Indemnización"
                                    Case "Item09"
                                        tipoFactura = "Varios"
                                        codTipoFactura = "Intereses de demora"
                                    Case "Item10"
                                        tipoFactura = "Varios"
                                        codTipoFactura = "Servicios"
                                    Case "Item11"
                                        tipoFactura = "Energia"
                                        codTipoFactura = "Inspección"
                                    Case Else
                                        tipoFactura = "Sin tipo"
                                        codTipoFactura = "00"
                                End Select

                                ' Each row starts Abierto and is dated with today's date without a
                                ' time part. Only the emitter, receiver and CUPS checks can change
                                ' the state to Rechazado.
                                estadoSolicitud = "Abierto"
                                fechaFichero = Date.Now.Date

                                Dim cupsReducido
                                ' CUPS values longer than 20 characters are cut to their first 20
                                ' and then used as a LIKE prefix. For example, a 22-character CUPS
                                ' matches any subscriber whose CUPS starts with those 20
                                ' characters.
                                If cups.Length > 20 Then
                                    cupsReducido = cups.Substring(0, 20)
                                Else
                                    cupsReducido = cups
                                End If

                                Dim codAbo As Integer
                                ' The first lookup prefers an active (Alta) subscriber. If none is
                                ' found, the second lookup falls back to the subscriber in Baja
                                ' with the most recent FechaBaja.
                                cmd = New SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Alta'", db)
                                cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                cmd.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cupsReducido + "%"
                                codAbo = cmd.ExecuteScalar()

                                If codAbo = Nothing Then
                                    cmd = New SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Baja' order by Abonados.FechaBaja desc", db)
                                    cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                    cmd.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cupsReducido + "%"
                                    codAbo = cmd.ExecuteScalar()
                                End If

                                ' errores keeps only the first failing check's code, because each
                                ' check sets it only while it is still 0. Every failing check
                                ' still appends its text. For example, an unknown emitter plus
                                ' type G gives code 1, Rechazado, and both texts.
                                Dim errores As Integer
                                errores = 0
                                Dim empresaEmisora As String
                                empresaEmisora = ""


                                empresaEmisora = xmlContent.Cabecera.CodigoREEEmpresaEmisora

                                ' The emitter must exist in EmpresasDistribuidoras for the current
                                ' company; otherwise incidence 1 applies.
                                Dim cmdEmpresaEmisora As New SqlCommand("select empresa from EmpresasDistribuidoras where empresa=" & CodigoEmpresa & " and codigo=@codigo", db)
                                cmdEmpresaEmisora.Parameters.Add("@codigo", SqlDbType.NVarChar).Value = empresaEmisora
                                Dim empresaEmisora2

                                empresaEmisora2 = cmdEmpresaEmisora.ExecuteScalar

                                If empresaEmisora2 Is Nothing Then
                                    ' Each incidence lookup expects a catalogue row with that
                                    ' Codigo. If none matches, dv.Item(0) throws and the outer
                                    ' Catch ends the whole pass.
                                    dv.RowFilter = "Codigo=" & "1"
                                    If errores = 0 Then
                                        errores = 1
                                        estadoSolicitud = "Rechazado"
                                    End If
                                    textoIncidencias += dv.Item(0)("Texto") & ". "
                                End If

                                Dim empresaDestino2 As String
                                empresaDestino2 = ""

                                empresaDestino2 = xmlContent.Cabecera.CodigoREEEmpresaDestino

                                ' The receiver code from the header must exist in
                                ' Comercializadoras for the current company; otherwise incidence 2
                                ' applies.
                                Dim cmdEmpresaDestino As New SqlCommand("select empresa from Comercializadoras where empresa=" & CodigoEmpresa & " and codigo=@codigo", db)
                                cmdEmpresaDestino.Parameters.Add("@codigo", SqlDbType.NVarChar).Value = empresaDestino2
                                Dim empresaDestino3

                                empresaDestino3 = cmdEmpresaDestino.ExecuteScalar

                                If empresaDestino3 Is Nothing Then
                                    dv.RowFilter = "Codigo=" & "2"
                                    If errores = 0 Then
                                        errores = 2
                                        estadoSolicitud = "Rechazado"
                                    End If
                                    textoIncidencias += dv.Item(0)("Texto") & ". "
                                End If

                                ' This check accepts any subscriber with the CUPS prefix
                                ' regardless of condAbo, so it can pass even when the Alta and
                                ' Baja lookups above left codAbo unset.
                                Dim cmdAboCups As New SqlCommand("select cups from abonados where empresa=" & CodigoEmpresa & " and cups like @cups", db)
                                cmdAboCups.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cupsReducido & "%"
                                Dim abonadoCups = cmdAboCups.ExecuteScalar
                                If abonadoCups Is Nothing Then
                                    dv.RowFilter = "Codigo=" & "3"
                                    If errores = 0 Then
                                        errores = 3
                                        estadoSolicitud = "Rechazado"
                                    End If
                                    textoIncidencias += dv.Item(0)("Texto") & ". "

                                End If

                                'ver si es tipo C, G o N

                                If Not xmlContent.Facturas.FacturaATR Is Nothing Then
                                    ' Invoice type N adds nothing, G adds incidence 21, C adds 22,
                                    ' and any other type adds 10. None of these change the state
                                    ' away from Abierto, so they only annotate the row.
                                    If Not (xmlContent.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura = Facturacion2017.TipoFactura.N) And Not (xmlContent.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura = Facturacion2017.TipoFactura.G) And Not (xmlContent.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura = Facturacion2017.TipoFactura.C) Then
                                        dv.RowFilter = "Codigo=" & "10"
                                        If errores = 0 Then
                                            errores = 10
                                        End If
                                        textoIncidencias += dv.Item(0)("Texto") & ". "
                                    ElseIf xmlContent.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura = Facturacion2017.TipoFactura.G Then
                                        dv.RowFilter = "Codigo=" & "21"
                                        If errores = 0 Then
                                            errores = 21
                                        End If
                                        textoIncidencias += dv.Item(0)("Texto") & ". "
                                    ElseIf xmlContent.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura = Facturacion2017.TipoFactura.C Then
                                        dv.RowFilter = "Codigo=" & "22"
                                        If errores = 0 Then
                                            errores = 22
                                        End If
                                        textoIncidencias += dv.Item(0)("Texto") & ". "
                                    End If
                                Else
                                    If Not (xmlContent.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura = Facturacion2017.TipoFactura.N) And Not (xmlContent.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura = Facturacion2017.TipoFactura.G) And Not (xmlContent.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura = Facturacion2017.TipoFactura.C) Then
                                        dv.RowFilter = "Codigo=" & "10"
                                        If errores = 0 Then
                                            errores = 10
                                        End If
                                        textoIncidencias += dv.Item(0)("Texto") & ". "
                                    ElseIf xmlContent.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura = Facturacion2017.TipoFactura.G Then
                                        dv.RowFilter = "Codigo=" & "21"
                                        If errores = 0 Then
                                            errores = 21
                                        End If
                                        textoIncidencias += dv.Item(0)("Texto") & ". "
                                    ElseIf xmlContent.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura = Facturacion2017.TipoFactura.C Then
                                        dv.RowFilter = "Codigo=" & "22"
                                        If errores = 0 Then
                                            errores = 22
                                        End If
                                        textoIncidencias += dv.Item(0)("Texto") & ". "
                                    End If
                                End If

                                ' The INSERT lists no columns, so the fourteen values must follow
                                ' the table's column order. The parameters themselves are bound by
                                ' name, so the order of the Add calls does not matter.
                                Dim cmd2 As New SqlCommand("INSERT into FacturasXML VALUES (@empresa, @nombre, @fecha, @tipo, @codTipo, @estado, @cups, @codCliente, @codEmisora, @numFac, @feChaFactura, @fichero, @codigoIncidencia, @textoIncidencia)", db)
                                cmd2.Parameters.Add("@nombre", SqlDbType.NVarChar).Value = nombreFichero.ToString
                                cmd2.Parameters.Add("@fecha", SqlDbType.DateTime).Value = fechaFichero
                                cmd2.Parameters.Add("@estado", SqlDbType.NVarChar).Value = estadoSolicitud
                                cmd2.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = tipoFactura
                                cmd2.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = codTipoFactura
                                cmd2.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups
                                cmd2.Parameters.Add("@codCliente", SqlDbType.Int).Value = codAbo
                                cmd2.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = empresaDestino
                                cmd2.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = numFactura
                                cmd2.Parameters.Add("@fechaFactura", SqlDbType.DateTime).Value = fechaFactura
                                ' The value assigned afterwards replaces the one passed to
                                ' AddWithValue, so the column receives the text read at the start,
                                ' the same XML that was deserialized.
                                cmd2.Parameters.AddWithValue("@fichero", System.Data.SqlDbType.Xml).Value = xmlData
                                cmd2.Parameters.Add("@codigoIncidencia", SqlDbType.Int).Value = errores
                                cmd2.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                cmd2.Parameters.Add("@textoIncidencia", SqlDbType.NVarChar).Value = textoIncidencias

                                cmd2.ExecuteNonQuery()

                                ' Every inserted row is counted, including those that end up
                                ' Rechazado.
                                numImportados += 1

                                ' Codes 0, 10, 21 and 22 mean no rejection, so the copy goes under
                                ' Aceptados. Codes 1, 2 and 3 send it under Rechazados.
                                If errores = 0 Or errores = 10 Or errores = 21 Or errores = 22 Then

                                    Dim xmlEsquemaPimera As New XmlDocument
                                    xmlEsquemaPimera.XmlResolver = Nothing
                                    ' The copy is made by loading the source file again and saving
                                    ' it under AppPath. Month and day are not zero-padded, so
                                    ' month 3 and day 5 give folders ending in -3 and -3-5. The
                                    ' file in carpetaXML is not removed here.
                                    xmlEsquemaPimera.Load(fich.FullName)
                                    If Not Directory.Exists(Datos.AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month() & "-" & Date.Now.Day() & "\Aceptados") Then
                                        Directory.CreateDirectory(Datos.AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month() & "-" & Date.Now.Day() & "\Aceptados")
                                    End If
                                    xmlEsquemaPimera.Save(Datos.AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month() & "-" & Date.Now.Day() & "\Aceptados\" & fich.Name)

                                    xmlEsquemaPimera = Nothing
                                    fich = Nothing
                                    xmlContent = Nothing
                                    xmlData = Nothing
                                    xmlHelper = Nothing

                                Else

                                    ' This branch mirrors the accepted branch, but writes into the
                                    ' Rechazados folder for the same day.
                                    Dim xmlEsquemaPimera As New XmlDocument
                                    xmlEsquemaPimera.XmlResolver = Nothing
                                    xmlEsquemaPimera.Load(fich.FullName)
                                    If Not Directory.Exists(Datos.AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month() & "-" & Date.Now.Day() & "\Rechazados") Then
                                        Directory.CreateDirectory(Datos.AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month() & "-" & Date.Now.Day() & "\Rechazados")
                                    End If
                                    xmlEsquemaPimera.Save(Datos.AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month() & "-" & Date.Now.Day() & "\Rechazados\" & fich.Name)

                                    xmlEsquemaPimera = Nothing
                                    fich = Nothing
                                    xmlContent = Nothing
                                    xmlData = Nothing
                                    xmlHelper = Nothing


                                End If

                            Else

                                ' When MensajeGlobalFacturaF1Existente returns False, each
                                ' duplicate gets its own message. Otherwise duplicates are only
                                ' counted, and one summary is shown after the loop.
                                If Not MensajeGlobalFacturaF1Existente() Then
                                    MessageBox.Show("El fichero " & nombreFichero.ToString() & " ya está en la base de datos.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                Else
                                    NumeroFacturasF1Existente += 1
                                End If


                                ' Duplicates are never inserted again, but a copy is still filed
                                ' under Repetidos for the day.
                                Dim xmlEsquemaPimera As New XmlDocument
                                xmlEsquemaPimera.XmlResolver = Nothing
                                xmlEsquemaPimera.Load(fich.FullName)
                                If Not Directory.Exists(Datos.AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month() & "-" & Date.Now.Day() & "\Repetidos") Then
                                    Directory.CreateDirectory(Datos.AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month() & "-" & Date.Now.Day() & "\Repetidos")
                                End If
                                xmlEsquemaPimera.Save(Datos.AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month() & "-" & Date.Now.Day() & "\Repetidos\" & fich.Name)

                                xmlEsquemaPimera = Nothing
                                fich = Nothing
                                xmlContent = Nothing
                                xmlData = Nothing
                                xmlHelper = Nothing

                            End If

                        End If

                        ' References are cleared at the end of every iteration, whichever branch
                        ' ran, so nothing from one file carries over to the next.
                        fich = Nothing
                        xmlContent = Nothing
                        sqlXML = Nothing
                        xmlData = Nothing
                        xmlHelper = Nothing

                    Next

                Else
                    erroresImportacion = True
                End If

            End If

            ListaFich.Items.Clear()
            ListaFich = Nothing

            ' Comparing an Integer with Nothing compares it with 0, so the summary appears only
            ' when at least one duplicate was counted.
            If NumeroFacturasF1Existente <> Nothing Then
                MessageBox.Show(NumeroFacturasF1Existente.ToString() + " facturas ya estaban en la base de datos.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If

            ' The grid is reloaded after every completed pass, including a declined one, so it
            ' shows the rows just inserted.
            CargaGrid()

        Catch ex As Exception
            ' Any exception that is not caught per file, such as a failed query or copy, stops the
            ' remaining files. It is shown as a message, and the pass is flagged as having errors.
            MessageBox.Show(ex.Message, "Welnerio")
            erroresImportacion = True
        End Try

    End Sub

End Class
