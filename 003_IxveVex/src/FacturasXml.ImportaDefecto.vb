' Imports each top-level *.xml file in carpetaXML into the FacturasXML table, after the user
' confirms, treating each file as one invoice message. Each file is parsed as XML and deserialized
' into a MensajeFacturacion. It is then checked for a duplicate and validated against the
' distributor, retailer and subscriber tables, with incidence codes and texts taken from
' IncidenciasXMLFacturas. A row is inserted holding the raw XML and the first incidence code, and
' a copy of the file is written to a dated folder under Aceptados, Rechazados or Repetidos.
' Datos.conectar is called before any command runs on db, and form-level state
' (erroresImportacion, textoIncidencias, numImportados) is updated along the way before CargaGrid
' refreshes the grid.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports C1.Win.C1TrueDBGrid
Imports System.Data
Imports System.Data.Sql
Partial Public Class FacturasXml
    Inherits System.Windows.Forms.Form





    ''' <summary>
    ''' Runs the whole import in one pass. Any exception not caught per file ends the run, so files
    ''' after the failing one are not processed, while rows already inserted stay in the table.
    ''' </summary>
    Private Sub ImportaDefecto()

        Try
            ' Reset so the flag reflects only this run; it is later set by a refused confirmation,
            ' a file that fails to parse or deserialize, or an unexpected exception.
            erroresImportacion = False

            Datos.conectar()

            ' The ListBox is never displayed; it only serves as an in-memory list of the file
            ' paths found.
            Dim listaArchivos As New ListBox

            listaArchivos.Items.Clear()

            ' SearchTopLevelOnly means files in subfolders of carpetaXML are not imported.
            For Each foundFile As String In My.Computer.FileSystem.GetFiles(
                carpetaXML, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*.xml")

                listaArchivos.Items.Add(foundFile)
            Next

            Dim totalFicheros As Int32 = listaArchivos.Items.Count

            ' An empty folder returns early without setting erroresImportacion and without calling
            ' CargaGrid.
            If listaArchivos.Items.Count = 0 Then
                MessageBox.Show("No hay ficheros en esta ruta", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

                Return

            End If

            ' Answering No skips the loop, marks erroresImportacion and still refreshes the grid.
            If MessageBox.Show("¿Desea importar " & listaArchivos.Items.Count & " ficheros?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                ' The incidence catalogue is read once for all files; later steps pick one row at
                ' a time by setting dv.RowFilter to a Codigo.
                Dim cmd As SqlCommand = New SqlCommand("SELECT * FROM IncidenciasXMLFacturas", db)
                Dim da As New SqlDataAdapter(cmd)
                Dim commandBuilder As SqlCommandBuilder = New SqlCommandBuilder(da)
                Dim ds As New DataTable
                da.Fill(ds)
                Dim dv As DataView = New DataView(ds)


                For count As Int32 = 0 To listaArchivos.Items.Count - 1
                    Dim xmlContents As SqlTypes.SqlXml
                    Dim unFichero As New FileInfo(listaArchivos.Items(count).ToString)
                    Dim NombreFichero As String
                    Dim estadoFichero As String
                    Dim fechaActual As Date
                    Dim flag As Boolean = True
                    ' textoIncidencias is form-level, so it is emptied per file to keep each
                    ' inserted row's text limited to that file's incidences.
                    textoIncidencias = ""
                    Dim textoIncidencia As String

                    Dim lectorXml As New XmlTextReader(unFichero.FullName)
                    ' With no resolver, the reader does not fetch external resources such as DTDs
                    ' referenced by the file.
                    lectorXml.XmlResolver = Nothing
                    ' A file that is not well-formed XML is reported and skipped, like one that
                    ' does not deserialize below.
                    Try
                        ' SqlXml consumes the whole reader, so malformed XML raises XmlException
                        ' here; the Finally block closes the reader even when Continue For skips
                        ' the file.
                        xmlContents = New SqlTypes.SqlXml(lectorXml)
                    Catch ex As XmlException
                        MessageBox.Show("El fichero " & unFichero.Name & " no es el tipo de fichero esperado.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        erroresImportacion = True
                        Continue For
                    Finally
                        lectorXml.Close()
                    End Try

                    ' Despite its name, textoIncidencia holds the complete XML text of the file;
                    ' it feeds deserialization and is stored in the @fichero column.
                    textoIncidencia = xmlContents.Value
                    xmlContents = Nothing
                    Dim objetoFactura As New IxveVex.Facturacion.MensajeFacturacion
                    Dim conv As New XmlHelper

                    Try

                        ' If deserialization fails, flag is cleared so the file gets no row and no
                        ' copy, but the loop still reaches the cleanup at its end.
                        objetoFactura = conv.Deserialize(New Xml.Serialization.XmlSerializer(New IxveVex.Facturacion.MensajeFacturacion().GetType), textoIncidencia)

                    Catch ex As Exception
                        MessageBox.Show("El fichero " & unFichero.Name & " no es el tipo de fichero esperado.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        flag = False
                        erroresImportacion = True
                    End Try
                    If flag Then

                        Dim tipoFactura As New IxveVex.Facturacion.TipoFactura
                        NombreFichero = unFichero.Name
                        Dim tipoF As String
                        Dim cupsXml As String
                        Dim numFactura As String
                        Dim fechaFactura As Date

                        ' Only the first invoice in the message is used. When FacturaATR is
                        ' Nothing, OtrasFacturas is read instead, and the same choice is repeated
                        ' for type, CUPS, date and the rectifying indicator.
                        If objetoFactura.Facturas.FacturaATR IsNot Nothing Then
                            numFactura = objetoFactura.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.NumeroFactura
                        Else
                            numFactura = objetoFactura.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.NumeroFactura
                        End If

                        Dim codigoEmisora As String = objetoFactura.Cabecera.CodigoREEEmpresaEmisora

                        Dim existeFacturaXML As String

                        ' A file counts as a duplicate when company, invoice number and issuer
                        ' code all match an existing row; ExecuteScalar returns Nothing when no
                        ' row matches, which is what the test below relies on.
                        Dim existeFactura As New SqlCommand("Select * from FacturasXML where Empresa=@empresa and NumFactura = @numFac and codEmisora=@codEmisora", db)
                        existeFactura.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = numFactura
                        existeFactura.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = codigoEmisora
                        existeFactura.Parameters.Add("@empresa", SqlDbType.Int).Value = codigoEmpresa
                        existeFacturaXML = existeFactura.ExecuteScalar


                        If existeFacturaXML Is Nothing Then
                            If objetoFactura.Facturas.FacturaATR IsNot Nothing Then
                                tipoFactura = objetoFactura.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura
                                cupsXml = objetoFactura.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DireccionSuministro.CUPS
                                fechaFactura = objetoFactura.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.FechaFactura
                            Else
                                tipoFactura = objetoFactura.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura
                                cupsXml = objetoFactura.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DireccionSuministro.CUPS
                                fechaFactura = objetoFactura.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.FechaFactura
                            End If

                            Dim cmd6 As SqlCommand
                            Dim cups6
                            Dim codigoCliente As Integer
                            Dim tipoFacturas As String
                            ' Maps the enum name to a category and a description, for example
                            ' Item04 gives tipoF "Varios" and tipoFacturas "Derechos de
                            ' Contratación"; any value not listed becomes "Sin tipo" and "00".
                            Select Case tipoFactura.ToString
                                Case = "Item01" : tipoF = "Energia" : tipoFacturas = "Normal"
                                Case = "Item02" : tipoF = "Energia" : tipoFacturas = "Modificación de Contrato"
                                Case = "Item03" : tipoF = "Energia" : tipoFacturas = "Baja de Contrato"
                                Case = "Item04" : tipoF = "Varios" : tipoFacturas = "Derechos de Contratación"
                                Case = "Item05" : tipoF = "Varios" : tipoFacturas = "Depósito de Garantía"
                                Case = "Item06" : tipoF = "Energia" : tipoFacturas = "Inspección"
                                Case = "Item07" : tipoF = "Varios" : tipoFacturas = "Atenciones(verificaciones)"
                                Case = "Item08" : tipoF = "Varios" : tipoFacturas = "Indemnización"
                                Case = "Item09" : tipoF = "Varios" : tipoFacturas = "Intereses de demora"
                                Case = "Item10" : tipoF = "Varios" : tipoFacturas = "Servicios"
                                Case Else : tipoF = "Sin tipo" : tipoFacturas = "00"

                            End Select
                            ' The state starts as "Abierto"; only incidences 1, 2 and 3 change it
                            ' to "Rechazado", while incidence 10 leaves it open.
                            estadoFichero = "Abierto"
                            fechaActual = Date.Now.Date


                            ' The CUPS is cut to 20 characters and matched as a prefix with LIKE,
                            ' so a 22-character CUPS becomes its first 20 characters followed by
                            ' %, matching subscribers stored with either the 20- or the
                            ' 22-character form.
                            If cupsXml.Length > 20 Then
                                cups6 = cupsXml.Substring(0, 20)
                            Else
                                cups6 = cupsXml
                            End If

                            cmd6 = New SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Alta'", db)
                            cmd6.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups6 + "%"
                            cmd6.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                            ' CInt of Nothing is 0, so when no active subscriber matches, the
                            ' query is retried for subscribers marked 'Baja'; if neither matches,
                            ' 0 is stored as the client code.
                            codigoCliente = CInt(cmd6.ExecuteScalar)
                            If codigoCliente = 0 Then
                                cmd6 = New SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Baja'", db)
                                cmd6.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups6 + "%"
                                cmd6.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa

                                codigoCliente = CInt(cmd6.ExecuteScalar)

                            End If
                            ' Only the first failing check sets the code, but every failing check
                            ' appends its text; for example, an unknown distributor plus an
                            ' unknown CUPS gives code 1 with both texts.
                            Dim tipoIncidencia As Integer = 0
                            Dim empresaEmisora As String
                            Dim cmd3 As SqlCommand
                            Dim comercializadora As String
                            Dim cmd4 As SqlCommand
                            Dim cuentaCups As SqlCommand
                            Dim existeCups As Object

                            empresaEmisora = ""

                            empresaEmisora = objetoFactura.Cabecera.CodigoREEEmpresaEmisora
                            ' The company code is concatenated into the SQL text, while the issuer
                            ' code from the file goes in as a parameter.
                            cmd3 = New SqlCommand("select empresa from EmpresasDistribuidoras where empresa=" & Datos.CodigoEmpresa & " and codigo=@codigo", db)
                            cmd3.Parameters.Add("@codigo", SqlDbType.NVarChar).Value = empresaEmisora
                            Dim empresaDistribuidoraOK As Object = cmd3.ExecuteScalar
                            If empresaDistribuidoraOK Is Nothing Then
                                ' dv(0) needs the catalogue to contain a row with this Codigo;
                                ' otherwise the indexer throws and the outer handler ends the
                                ' whole run.
                                dv.RowFilter = "Codigo=1"
                                If tipoIncidencia = 0 Then
                                    tipoIncidencia = 1
                                    estadoFichero = "Rechazado"

                                End If
                                textoIncidencias += dv(0).Item("Texto") & ". "
                            End If
                            comercializadora = ""
                            comercializadora = objetoFactura.Cabecera.CodigoREEEmpresaDestino
                            cmd4 = New SqlCommand("select empresa from Comercializadoras where empresa=" & Datos.CodigoEmpresa & " and codigo=@codigo", db)
                            cmd4.Parameters.Add("@codigo", SqlDbType.NVarChar).Value = comercializadora
                            Dim empresaComercializadoraOK As Object = cmd4.ExecuteScalar
                            If empresaComercializadoraOK Is Nothing Then
                                dv.RowFilter = "Codigo=2"
                                If tipoIncidencia = 0 Then
                                    tipoIncidencia = 2
                                    estadoFichero = "Rechazado"
                                End If
                                textoIncidencias += dv(0).Item("Texto") & ". "
                            End If

                            ' Unlike the client lookup, this existence check ignores condAbo, so a
                            ' CUPS belonging to any subscriber passes.
                            cuentaCups = New SqlCommand("select cups from abonados where empresa=" & Datos.CodigoEmpresa & " and cups like @cups", db)
                            cuentaCups.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups6 + "%"
                            existeCups = cuentaCups.ExecuteScalar
                            If existeCups Is Nothing Then
                                dv.RowFilter = "Codigo=3"
                                If tipoIncidencia = 0 Then
                                    tipoIncidencia = 3
                                    estadoFichero = "Rechazado"
                                End If
                                textoIncidencias += dv(0).Item("Texto") & ". "
                            End If
                            ' A rectifying invoice (indicator other than N) records code 10 only
                            ' if no earlier incidence was found, and it does not reject the file.
                            If objetoFactura.Facturas.FacturaATR IsNot Nothing Then
                                If objetoFactura.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.IndicativoFacturaRectificadora <>
                                        IxveVex.Facturacion.TipoFacturaRectificadora.N Then
                                    dv.RowFilter = "Codigo=10"
                                    If tipoIncidencia = 0 Then
                                        tipoIncidencia = 10
                                    End If
                                    textoIncidencias += dv(0).Item("Texto") & ". "
                                End If
                            Else
                                If objetoFactura.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.IndicativoFacturaRectificadora <>
                                        IxveVex.Facturacion.TipoFacturaRectificadora.N Then
                                    dv.RowFilter = "Codigo=10"
                                    If tipoIncidencia = 0 Then
                                        tipoIncidencia = 10
                                    End If
                                    textoIncidencias += dv(0).Item("Texto") & ". "
                                End If
                            End If
                            Dim cmdInsertar As SqlCommand
                            ' VALUES is positional, so FacturasXML's column order must match this
                            ' list; the parameters below are bound by name, so the order they are
                            ' added in does not matter.
                            cmdInsertar = New SqlCommand("INSERT into FacturasXML VALUES (@empresa, @nombre, @fecha, @tipo, @codTipo, @estado, @cups, @codCliente, @codEmisora, @numFac, @feChaFactura, @fichero, @codigoIncidencia, @textoIncidencia)", db)


                            cmdInsertar.Parameters.Add("@nombre", SqlDbType.NVarChar).Value = NombreFichero.ToString
                            cmdInsertar.Parameters.Add("@fecha", SqlDbType.DateTime).Value = fechaActual
                            cmdInsertar.Parameters.Add("@estado", SqlDbType.NVarChar).Value = estadoFichero
                            cmdInsertar.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = tipoF

                            cmdInsertar.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = tipoFacturas

                            cmdInsertar.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cupsXml
                            cmdInsertar.Parameters.Add("@codCliente", SqlDbType.Int).Value = codigoCliente
                            cmdInsertar.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = codigoEmisora
                            cmdInsertar.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = numFactura
                            cmdInsertar.Parameters.Add("@fechaFactura", SqlDbType.DateTime).Value = fechaFactura

                            ' The second argument of AddWithValue is taken as a value, not a type;
                            ' the XML text assigned to Value right after is what gets sent.
                            cmdInsertar.Parameters.AddWithValue("@fichero", SqlDbType.Xml).Value = textoIncidencia
                            cmdInsertar.Parameters.Add("@codigoIncidencia", SqlDbType.Int).Value = tipoIncidencia
                            cmdInsertar.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                            cmdInsertar.Parameters.Add("@textoIncidencia", SqlDbType.NVarChar).Value = textoIncidencias
                            ' numImportados counts inserted rows only; duplicates and unreadable
                            ' files do not increase it.
                            cmdInsertar.ExecuteNonQuery()
                            ' Contabilizamos los ficheros importados
                            numImportados += 1

                            ' Guardamos el fichero cargado en la BD en la carpeta correspondiente según la fecha de carga
                            ' y según si se ha podido tratar o no el fichero
                            If tipoIncidencia = 0 Or tipoIncidencia = 10 Then ' FIchero correcto o tipoFactura rectificadora
                                ' Files with code 0 or 10 are saved as accepted.
                                Dim _fichCargadoOk As New Xml.XmlDocument
                                _fichCargadoOk.XmlResolver = Nothing

                                ' The document is loaded and saved again rather than copied, so
                                ' the stored copy is the reserialized XML; the source file in
                                ' carpetaXML is not removed here.
                                _fichCargadoOk.Load(unFichero.FullName)

                                ' Month and day are not zero-padded, so the third day of March
                                ' gives folders such as year-3 and year-3-3 below AppPath(True) &
                                ' "FacturasXML".
                                If Not Directory.Exists(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & "Aceptados") Then
                                    Directory.CreateDirectory(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & "Aceptados")
                                End If

                                ' XmlDocument.Save overwrites a file of the same name already in
                                ' the target folder.
                                _fichCargadoOk.Save(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & "Aceptados" & "\" & unFichero.Name)
                                _fichCargadoOk = Nothing
                                unFichero = Nothing
                                objetoFactura = Nothing
                                textoIncidencia = Nothing
                                conv = Nothing

                            Else ' Fichero rechazado
                                ' Reached for codes 1, 2 and 3, the checks that mark the file
                                ' "Rechazado".
                                Dim _fichRechazado As New Xml.XmlDocument
                                _fichRechazado.XmlResolver = Nothing

                                _fichRechazado.Load(unFichero.FullName)

                                If Not Directory.Exists(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & "Rechazados") Then
                                    Directory.CreateDirectory(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & "Rechazados")
                                End If

                                _fichRechazado.Save(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & "Rechazados" & "\" & unFichero.Name)
                                _fichRechazado = Nothing
                                unFichero = Nothing
                                objetoFactura = Nothing
                                textoIncidencia = Nothing
                                conv = Nothing
                            End If



                        Else

                            ' A duplicate only triggers a message and a copy to Repetidos; no row
                            ' is inserted and erroresImportacion is not set.
                            MessageBox.Show("El fichero " & NombreFichero.ToString & " ya está en la base de datos.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            Dim _fichRedundante As New Xml.XmlDocument
                            _fichRedundante.XmlResolver = Nothing

                            _fichRedundante.Load(unFichero.FullName)

                            If Not Directory.Exists(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & "Repetidos") Then
                                Directory.CreateDirectory(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & "Repetidos")
                            End If

                            _fichRedundante.Save(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & "Repetidos" & "\" & unFichero.Name)
                            _fichRedundante = Nothing
                            unFichero = Nothing
                            objetoFactura = Nothing
                            textoIncidencia = Nothing
                            conv = Nothing
                        End If
                    End If

                    ' Releases the per-file references; a file skipped by Continue For after a
                    ' parse error bypasses this block.
                    unFichero = Nothing
                    objetoFactura = Nothing
                    xmlContents = Nothing
                    textoIncidencia = Nothing
                    conv = Nothing



                Next
            Else
                erroresImportacion = True
            End If
            listaArchivos.Items.Clear()
            listaArchivos = Nothing
            ' The grid is refreshed after both a completed import and a refused confirmation, but
            ' not after an early return or an exception.
            CargaGrid()

        Catch ex As Exception
            ' Shows only the exception message; files not yet processed in this run are abandoned.
            MessageBox.Show(ex.Message, "Welnerio")
            erroresImportacion = True
        End Try

    End Sub

End Class
