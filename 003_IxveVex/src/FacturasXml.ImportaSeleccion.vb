' Imports a batch of electricity-billing XML files into the FacturasXML table, one file at a time,
' after the user confirms. Each file is checked for well-formed XML, deserialized into a billing
' message, and checked for duplicates by company, invoice number and issuer code. A new invoice is
' classified by type and linked to a subscriber by CUPS. It is then validated against the
' company's distributor, retailer and subscriber tables, stored with its full XML and an incidence
' code, and copied into a dated Aceptados or Rechazados folder; duplicates go to Repetidos
' instead. The work shares the connection opened by Conectar, the CodigoEmpresa value, the
' textoIncidencias field and an incidence-text table that is loaded once per run, and it ends by
' refreshing the grid through CargaGrid.
Imports C1.Win.C1TrueDBGrid
Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.IO.Compression
Imports System.Xml
Imports System.Xml.Schema
Imports System.Runtime.Serialization.Formatters.Binary


Partial Public Class FacturasXml
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Per-file errors (unparseable XML, wrong message type) are reported and skipped. Any other
    ''' exception escapes to the outer Catch, which stops the remaining files after showing its
    ''' message.
    ''' </summary>
    Private Sub ImportaSeleccion()
        Dim importados As Integer
        Try
            ' Opens the connection held in db, which every command below reuses. It must run
            ' before any query.
            Conectar()
            Dim numfich As Integer
            numfich = lbFicheros.Count
            ' With an empty list, the method returns before CargaGrid, so the grid is not
            ' refreshed.
            If lbFicheros.Count = 0 Then
                MessageBox.Show("No hay ficheros en esta ruta", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            ' On "No", nothing is imported, but control still reaches CargaGrid.
            If MessageBox.Show("¿Desea importar " & lbFicheros.Count & " ficheros?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                ' Loads the incidence catalogue once per run. The view over it is re-filtered by
                ' Codigo for each failed check, and dv(0) then supplies that code's Texto.
                Dim cmdIncidencia As New SqlCommand("SELECT * FROM IncidenciasXMLFacturas", db)
                Dim adIncidencia As New SqlDataAdapter(cmdIncidencia)
                Dim cbIncidencia As New SqlCommandBuilder(adIncidencia)
                Dim dtIncidencia As New DataTable
                adIncidencia.Fill(dtIncidencia)
                ' Each lookup below needs a row with that Codigo (1, 2, 3 or 10). Without one,
                ' dv(0) throws, and the outer Catch ends the whole import.
                Dim dv As New DataView(dtIncidencia)

                ' lbFicheros holds file paths; each entry is turned into a FileInfo for name and
                ' full path.
                For i = 0 To lbFicheros.Count - 1

                    Dim f As New FileInfo(lbFicheros(i).ToString)
                    Dim valido As Boolean = True


                    Dim texto As String
                    Dim dfecha As Date
                    Dim a As String
                    Dim b As String
                    Dim c As String

                    ' textoIncidencias is a class field. It is cleared here so each file's
                    ' incidence text starts empty and does not carry over from the previous file.
                    textoIncidencias = ""

                    Dim sqlSerial As System.Data.SqlTypes.SqlXml
                    ' Setting XmlResolver to Nothing stops the reader from fetching external DTDs
                    ' or entities while the file is read.
                    Dim lector As New XmlTextReader(f.FullName)
                    lector.XmlResolver = Nothing
                    ' Building SqlXml reads the whole document, so malformed XML raises
                    ' XmlException here. The file is then skipped without being counted or moved,
                    ' and Finally still closes the reader before Continue For takes effect.
                    Try
                        sqlSerial = New System.Data.SqlTypes.SqlXml(lector)
                    Catch ex As XmlException
                        MessageBox.Show("El fichero " & f.Name & " no es el tipo de fichero esperado.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        Continue For
                    Finally
                        lector.Close()
                    End Try
                    ' c keeps the document as a string. It is both the deserializer's input and
                    ' the XML stored in the @fichero column.
                    c = sqlSerial.Value
                    sqlSerial = Nothing

                    '' Creamos una instancia de la clase que machea con el XML
                    Dim oEnvio As New IxveVex.Facturacion.MensajeFacturacion()
                    '' Nueva instancia del helper
                    Dim oHelper As New XmlHelper
                    '' Deserializamos el objeto
                    Try
                        ' Well-formed XML that does not match MensajeFacturacion fails here.
                        ' valido becomes False, so the file is only reported: it is not inserted,
                        ' counted or moved.
                        oEnvio = oHelper.Deserialize(New System.Xml.Serialization.XmlSerializer(New IxveVex.Facturacion.MensajeFacturacion().GetType()), c)
                    Catch ex As Exception
                        MessageBox.Show("El fichero " & f.Name & " no es el tipo de fichero esperado.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        valido = False
                    End Try
                    ' Only the first invoice of the message is read, at index 0. FacturaATR takes
                    ' precedence, and when it is Nothing the code relies on OtrasFacturas being
                    ' present.
                    If (valido) Then
                        Dim tf As New IxveVex.Facturacion.TipoFactura
                        texto = f.Name
                        Dim cups As String
                        Dim codCliente As Integer
                        Dim fechaFac As Date
                        Dim numfac As String
                        If Not oEnvio.Facturas.FacturaATR Is Nothing Then
                            numfac = oEnvio.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.NumeroFactura
                        Else
                            numfac = oEnvio.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.NumeroFactura
                        End If
                        ' Invoice number plus issuer REE code plus CodigoEmpresa form the
                        ' duplicate key checked next.
                        Dim codEmisora As String = oEnvio.Cabecera.CodigoREEEmpresaEmisora

                        Dim gg As String
                        ' ExecuteScalar returns the first column of the first matching row, or
                        ' Nothing when no row matches. gg is therefore only a presence test.
                        Dim hh As New SqlCommand("Select * from FacturasXML where Empresa=@empresa and NumFactura = @numFac and codEmisora=@codEmisora", db)
                        hh.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = numfac
                        hh.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = codEmisora
                        hh.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa

                        gg = hh.ExecuteScalar
                        ' Nothing means the invoice is new and goes through classification and
                        ' validation. Otherwise the Else branch treats it as a repeat.
                        If gg Is Nothing Then
                            If Not oEnvio.Facturas.FacturaATR Is Nothing Then
                                tf = oEnvio.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura
                                cups = oEnvio.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DireccionSuministro.CUPS
                                fechaFac = oEnvio.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.FechaFactura
                            Else
                                tf = oEnvio.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura
                                cups = oEnvio.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DireccionSuministro.CUPS
                                fechaFac = oEnvio.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.FechaFactura
                            End If
                            Dim b1 As String
                            ' The type enum's member names Item01 to Item10 decide two things. a
                            ' gets the category, "Energia" or "Varios", and b1 gets the
                            ' description. Any other value gives "Sin tipo" and "00". For example,
                            ' Item05 yields "Varios" and "Depósito de Garantía".
                            Select Case tf.ToString
                                Case "Item01"
                                    a = "Energia"
                                    b1 = "Normal"
                                Case "Item02"
                                    a = "Energia"
                                    b1 = "Modificación de Contrato"
                                Case "Item03"
                                    a = "Energia"
                                    b1 = "Baja de Contrato"
                                Case "Item04"
                                    a = "Varios"
                                    b1 = "Derechos de Contratación"
                                Case "Item05"
                                    a = "Varios"
                                    b1 = "Depósito de Garantía"
                                Case "Item06"
                                    a = "Energia"
                                    b1 = "Inspección"
                                Case "Item07"
                                    a = "Varios"
                                    b1 = "Atenciones(verificaciones)"
                                Case "Item08"
                                    a = "Varios"
                                    b1 = "Indemnización"
                                Case "Item09"
                                    a = "Varios"
                                    b1 = "Intereses de demora"
                                Case "Item10"
                                    a = "Varios"
                                    b1 = "Servicios"
                                Case Else
                                    a = "Sin tipo"
                                    b1 = "00"
                            End Select
                            ' Every new invoice starts as "Abierto". Only the emitter, destination
                            ' and CUPS checks below change it to "Rechazado".
                            b = "Abierto"
                            dfecha = Date.Now.Date

                            ' The CUPS is cut to its first 20 characters and used as a LIKE
                            ' prefix. For example, a 22-character CUPS matches any stored CUPS
                            ' that begins with those 20 characters, whatever its suffix.
                            Dim objetoCups
                            If cups.Length > 20 Then
                                objetoCups = cups.Substring(0, 20)
                            Else
                                objetoCups = cups
                            End If

                            ' First looks for an active ('Alta') subscriber. If no row is found,
                            ' VB converts the Nothing from ExecuteScalar to 0 in the Integer
                            ' codCliente.
                            Dim cmdIn As New SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Alta'", db)
                            cmdIn.Parameters.Add("@cups", SqlDbType.NVarChar).Value = objetoCups + "%"
                            cmdIn.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa

                            codCliente = cmdIn.ExecuteScalar
                            ' When there is no active subscriber, falls back to a cancelled one,
                            ' taking the one with the latest FechaBaja. If that also finds none,
                            ' codCliente stays 0 and the invoice is still stored with 0.
                            If codCliente = 0 Then
                                cmdIn = New SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Baja' order by Abonados.FechaBaja desc ", db)
                                cmdIn.Parameters.Add("@cups", SqlDbType.NVarChar).Value = objetoCups + "%"
                                cmdIn.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa

                                codCliente = cmdIn.ExecuteScalar
                            End If

                            ' incidencia keeps only the first failing check's code, while
                            ' textoIncidencias gathers the text of every failing check. For
                            ' example, if the emitter check and the CUPS check both fail,
                            ' incidencia is 1 and the text holds both codes' texts, each followed
                            ' by ". ".
                            Dim incidencia As Integer = 0

                            Dim codigoEmisora As String = ""
                            codigoEmisora = oEnvio.Cabecera.CodigoREEEmpresaEmisora
                            Dim cmdEmpresa As New SqlCommand("select empresa from EmpresasDistribuidoras where empresa=@empresa and codigo=@codigo", db)
                            cmdEmpresa.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                            cmdEmpresa.Parameters.Add("@codigo", SqlDbType.NVarChar).Value = If(codigoEmisora, "")
                            Dim emp As Object
                            emp = cmdEmpresa.ExecuteScalar
                            ' The issuer's REE code must exist in EmpresasDistribuidoras for this
                            ' company. A null code is sent as "" so the parameter always has a
                            ' value.
                            If emp Is Nothing Then
                                dv.RowFilter = "Codigo=1"
                                If incidencia = 0 Then
                                    incidencia = 1
                                    b = "Rechazado"
                                End If
                                textoIncidencias += dv(0).Item("Texto") & ". "
                            End If


                            ' The recipient's REE code must likewise exist in Comercializadoras
                            ' for this company. Failing this gives code 2 when nothing failed
                            ' earlier.
                            Dim codigoDestino As String = ""
                            codigoDestino = oEnvio.Cabecera.CodigoREEEmpresaDestino
                            Dim cmdComer As New SqlCommand("select empresa from Comercializadoras where empresa=@empresa and codigo=@codigo", db)
                            cmdComer.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                            cmdComer.Parameters.Add("@codigo", SqlDbType.NVarChar).Value = If(codigoDestino, "")
                            Dim dest As Object
                            dest = cmdComer.ExecuteScalar
                            If dest Is Nothing Then
                                dv.RowFilter = "Codigo=2"
                                If incidencia = 0 Then
                                    incidencia = 2
                                    b = "Rechazado"
                                End If
                                textoIncidencias += dv(0).Item("Texto") & ". "
                            End If

                            ' This check is limited to the current company, like the subscriber
                            ' lookup above. Its failure (code 3) rejects the invoice.
                            Dim cmdCups As New SqlCommand("select cups from abonados where empresa=@empresa and cups like @cups", db)
                            cmdCups.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                            cmdCups.Parameters.Add("@cups", SqlDbType.NVarChar).Value = objetoCups & "%"
                            Dim cuP As Object
                            cuP = cmdCups.ExecuteScalar
                            ' Unlike the subscriber lookup, this check ignores condAbo, so a
                            ' cancelled subscriber with the same CUPS prefix still passes.
                            If cuP Is Nothing Then
                                dv.RowFilter = "Codigo=3"
                                If incidencia = 0 Then
                                    incidencia = 3
                                    b = "Rechazado"
                                End If
                                textoIncidencias += dv(0).Item("Texto") & ". "
                            End If

                            If Not oEnvio.Facturas.FacturaATR Is Nothing Then
                                '' Facturas atr: oEnvio.Facturas.FacturaATR
                                If oEnvio.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.IndicativoFacturaRectificadora <> IxveVex.Facturacion.TipoFacturaRectificadora.N Then
                                    ' A rectifying invoice (indicator other than N) gets code 10
                                    ' but leaves the state unchanged. Code 10 is later treated
                                    ' like 0, so the file goes to Aceptados.
                                    dv.RowFilter = "Codigo=10"
                                    If incidencia = 0 Then
                                        incidencia = 10
                                    End If
                                    textoIncidencias += dv(0).Item("Texto") & ". "
                                End If
                            Else
                                '' Facturas varias: oEnvio.Facturas.OtrasFacturas
                                If oEnvio.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.IndicativoFacturaRectificadora <> IxveVex.Facturacion.TipoFacturaRectificadora.N Then
                                    dv.RowFilter = "Codigo=10"
                                    If incidencia = 0 Then
                                        incidencia = 10
                                    End If
                                    textoIncidencias += dv(0).Item("Texto") & ". "
                                End If
                            End If

                            ' The INSERT names no columns, so its parameters must match the
                            ' table's column order. The order in which parameters are added below
                            ' does not matter, because they are matched by name.
                            Dim cmd As New SqlCommand("INSERT into FacturasXML VALUES (@empresa, @nombre, @fecha, @tipo, @codTipo, @estado, @cups, @codCliente, @codEmisora, @numFac, @feChaFactura, @fichero, @codigoIncidencia, @textoIncidencia)", db)
                            cmd.Parameters.Add("@nombre", SqlDbType.NVarChar).Value = texto.ToString
                            cmd.Parameters.Add("@fecha", SqlDbType.DateTime).Value = dfecha
                            cmd.Parameters.Add("@estado", SqlDbType.NVarChar).Value = b
                            cmd.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = a
                            cmd.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = b1
                            cmd.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups
                            cmd.Parameters.Add("@codCliente", SqlDbType.Int).Value = codCliente
                            cmd.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = codEmisora
                            cmd.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = numfac
                            cmd.Parameters.Add("@fechaFactura", SqlDbType.DateTime).Value = fechaFac
                            cmd.Parameters.AddWithValue("@fichero", SqlDbType.Xml).Value = c
                            cmd.Parameters.Add("@codigoIncidencia", SqlDbType.Int).Value = incidencia
                            cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                            cmd.Parameters.Add("@textoIncidencia", SqlDbType.NVarChar).Value = textoIncidencias
                            ' The row is inserted even for rejected invoices, whose state and
                            ' incidence fields record why. importados therefore counts both
                            ' accepted and rejected files.
                            cmd.ExecuteNonQuery()
                            importados += 1
                            ' Only codes 0 and 10 count as accepted. Any of codes 1, 2 or 3 sends
                            ' the file to Rechazados.
                            If incidencia = 0 Or incidencia = 10 Then

                                ' The file is reloaded and saved as a copy through XmlDocument, so
                                ' the copy is re-serialized rather than byte-identical, and the
                                ' source file is left where it was.
                                Dim docXml6 As New XmlDocument()
                                docXml6.XmlResolver = Nothing
                                docXml6.Load(f.FullName)
                                ' The folder path is built from the current date without zero
                                ' padding: AppPath(True) & "FacturasXML\" & year-month, then
                                ' year-month-day, then the outcome folder. Month 3 therefore
                                ' appears as "-3", not "-03". CreateDirectory makes the missing
                                ' parent folders too.
                                If Not Directory.Exists(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados") Then
                                    Directory.CreateDirectory(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados")
                                End If
                                docXml6.Save(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados\" & f.Name)

                                docXml6 = Nothing
                                ' These are local variables, so clearing them has no effect
                                ' outside the loop.
                                f = Nothing
                                oEnvio = Nothing
                                c = Nothing
                                oHelper = Nothing

                            Else

                                ' Same copy step as above, but into the Rechazados folder for the
                                ' current date.
                                Dim docXml6 As New XmlDocument()
                                docXml6.XmlResolver = Nothing
                                docXml6.Load(f.FullName)
                                If Not Directory.Exists(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados") Then
                                    Directory.CreateDirectory(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados")
                                End If
                                docXml6.Save(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados\" & f.Name)

                                docXml6 = Nothing
                                f = Nothing
                                oEnvio = Nothing
                                c = Nothing
                                oHelper = Nothing

                            End If

                        Else
                            ' Duplicates are only reported and copied to Repetidos. No row is
                            ' written, and importados is not increased.
                            MessageBox.Show("El fichero " & texto.ToString & " ya está en la base de datos.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            Dim docXml6 As New XmlDocument()
                            docXml6.XmlResolver = Nothing
                            docXml6.Load(f.FullName)
                            If Not Directory.Exists(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos") Then
                                Directory.CreateDirectory(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos")
                            End If
                            docXml6.Save(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos\" & f.Name)

                            docXml6 = Nothing
                            f = Nothing
                            oEnvio = Nothing
                            c = Nothing
                            oHelper = Nothing

                        End If


                    End If
                    ' These clears also run on the deserialization-failure path, where the
                    ' branches above were skipped.
                    f = Nothing
                    oEnvio = Nothing
                    sqlSerial = Nothing
                    c = Nothing
                    oHelper = Nothing
                Next
                ' Picks singular wording only when exactly one file was inserted. Zero uses the
                ' plural form.
                If importados <> 1 Then
                    MessageBox.Show("Importados " & importados & " ficheros", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("Importado " & importados & " fichero", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

            ' Reloads the grid so newly inserted rows appear. It is skipped when an exception
            ' reaches the Catch below or when the file list was empty.
            CargaGrid()
        Catch ex As Exception
            ' Any unexpected error, including a database failure or a missing incidence row, ends
            ' the loop here. Rows already inserted and files already copied stay as they are.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub


End Class
