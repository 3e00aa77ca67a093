' Imports a list of energy billing XML files selected by the user into the FacturasXML table, one
' file at a time. Each file is read as XML and deserialized into a
' FacturacionV3.MensajeFacturacion. It is then checked for an existing row with the same company,
' invoice number and sender code. A new file is matched to a subscriber and validated against the
' sender, destination and CUPS tables and against the invoice type. The row stores the first
' incidence code found plus the text of every incidence, taken from IncidenciasXMLFacturas. A copy
' of each processed file goes into a dated Aceptados, Rechazados or Repetidos folder under the
' application path, and CargaGrid refreshes the form at the end.
Imports System.IO
Imports System.Xml


#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
Partial Public Class FacturasXmlV3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole import after one confirmation. An error that is not caught inside the loop
    ''' shows its message and stops the remaining files, and rows already inserted stay in the
    ''' database.
    ''' </summary>
    Private Sub ImportaSeleccion()
        Try

            Dim dadesCorrectes As Boolean
            Dim numContador As Integer
            Dim nombreFichero As String
            Dim cups As String
            Dim numFactura As String
            Dim codEmisora As String
            Dim fechaFactura As Date
            Dim TipoFacturas As String
            Dim File As FileInfo
            Dim textoIncidencia As String
            Dim EstadoFichero As String
            Dim CodigoTipo As String
            Dim fecha As Date
            Dim importado As Integer
            Dim fechaLimite As Date
            Dim clienteDemasiadoAntiguo As Boolean
            Dim facturaAbierta As Boolean

            Dim codigoAbonado As Integer
            Dim aliasCliente As String
            Dim tipoCliente As String


            Dim TipoSvaFacturas As String
            Dim dv As DataView
            Dim DiaFinPermanencia As Date
            Dim nForzoso As Boolean
            ' Every command below runs on db, so this call must come before any query is built.
            Datos.conectar()

            Dim numFicheros As Integer
            numFicheros = lbFicheros.Count
            ' With an empty list, Exit Try leaves the outer Try at once, so no question is asked
            ' and CargaGrid is skipped.
            If lbFicheros.Count = 0 Then
                MessageBox.Show("No hay ficheros en esta ruta", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Try
            End If
            ' Answering No skips the whole import but still reaches CargaGrid below.
            If MessageBox.Show("¿Desea importar " & lbFicheros.Count & " ficheros?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                ' The incidence catalogue is read once per run. Each validation below filters this
                ' same view by Codigo and takes the Texto of its first row, so every code used
                ' here must exist in that table; otherwise the indexer throws and the outer Catch
                ' ends the run.
                Dim cmdValidarMAE As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT * FROM IncidenciasXMLFacturas", db)
                Dim daIncidencias As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmdValidarMAE)
                Dim cb As SqlClient.SqlCommandBuilder
                cb = New SqlClient.SqlCommandBuilder(daIncidencias)
                Dim ds As DataTable = New DataTable
                daIncidencias.Fill(ds)
                Dim dvIncidencias As DataView = New DataView(ds)

                Dim numeroCambios As Integer
                ' Each pass handles one entry of lbFicheros, and the per-file state is reset at
                ' the top of the pass so nothing carries over from the previous file.
                For j As Integer = 0 To lbFicheros.Count - 1
                    File = Nothing
                    ' The text of each list entry is taken as a full file path.
                    File = New IO.FileInfo(lbFicheros(j).ToString) 'Creamos un Objeto FileInfo
                    Dim ficheroClase As String
                    Dim fechaImportacion As Date = Date.Now
                    ficheroClase = ""
                    Dim textoCreacionFactura As String = ""
                    Dim DatosFichero As String
                    Dim almacenarTipoAbono As String
                    Dim conceptoAbonoOrg As String
                    Dim conceptoAbono As String
                    Dim conceptoRectificadoOrg As String
                    conceptoAbonoOrg = ""

                    ' Reset per file: textoIncidencias collects one sentence per incidence and
                    ' must start empty for every file, just as dadesCorrectes must start True.
                    dadesCorrectes = True
                    textoIncidencias = ""
                    numContador = 0

                    Dim lectorXML As New XmlTextReader(File.FullName)
                    ' Clearing the resolver stops the reader from fetching external DTDs or
                    ' entities that the file references.
                    lectorXML.XmlResolver = Nothing
                    Dim dataXML As SqlTypes.SqlXml = Nothing
                    Dim MensajeFacturacionTemp As New FacturacionV3.MensajeFacturacion
                    Dim objHelper As New XmlHelper()
                    Dim fac As FacturacionV3.Factura


                    Try
                        ' A file that is not well-formed XML or does not deserialize as
                        ' MensajeFacturacion is only reported: it is not inserted, not counted and
                        ' not copied to any folder.
                        Try
                            ' SqlXml consumes the whole reader, and Value returns the document as
                            ' a string; this text is also what gets stored in the @fichero column.
                            dataXML = New SqlTypes.SqlXml(lectorXML)
                            DatosFichero = dataXML.Value
                        Finally
                            ' Closing in Finally releases the file handle even when reading fails,
                            ' and the same file is opened again later to copy it into a result
                            ' folder.
                            lectorXML.Close()
                        End Try
                        dataXML = Nothing
                        ' Deserialization works on the string, not on the file, and any exception
                        ' from reading or deserializing falls into the Catch below.
                        MensajeFacturacionTemp = objHelper.Deserialize(New System.Xml.Serialization.XmlSerializer(New FacturacionV3.MensajeFacturacion().GetType), DatosFichero)

                    Catch ex As Exception
                        MessageBox.Show("El fichero " & File.Name & " no es el tipo de fichero esperado.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        dadesCorrectes = False
                    End Try

                    ' The rest of the pass runs only for files that were read and deserialized;
                    ' dadesCorrectes is the only signal passed on from the parsing block.
                    If dadesCorrectes = True Then
                        nForzoso = False
                        Dim tipoFacturacion As FacturacionV3.MotivoFacturacion
                        tipoFacturacion = New FacturacionV3.MotivoFacturacion
                        nombreFichero = File.Name
                        ' Only the first invoice of the message is used: FacturaATR when present,
                        ' otherwise OtrasFacturas. Its fiscal code, together with the sender REE
                        ' code, identifies the file for duplicate detection.
                        If Not MensajeFacturacionTemp.Facturas.FacturaATR Is Nothing Then
                            numFactura = MensajeFacturacionTemp.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.CodigoFiscalFactura
                        Else
                            numFactura = MensajeFacturacionTemp.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.CodigoFiscalFactura
                        End If
                        ' The sender code comes from the header, not the invoice, and is used both
                        ' for the duplicate check and for the stored row.
                        codEmisora = MensajeFacturacionTemp.Cabecera.CodigoREEEmpresaEmisora
                        cups = MensajeFacturacionTemp.Cabecera.CUPS

                        '*************Buscamos si el fichero ya esta en la base de datos*************
                        Dim comandoConsulta As SqlClient.SqlCommand = New SqlClient.SqlCommand("Select * from FacturasXML where Empresa=@empresa and NumFactura = @numFac and codEmisora=@codEmisora", db)
                        ' A row with the same company, invoice number and sender code marks the
                        ' file as a repeat, whatever the file name is.
                        comandoConsulta.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = numFactura
                        comandoConsulta.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = codEmisora
                        comandoConsulta.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                        ' A timeout of 0 lets the query wait without a limit.
                        comandoConsulta.CommandTimeout = 0
                        ' ExecuteScalar returns Nothing when no row matches, and that is the only
                        ' case treated as a new file.
                        Dim ficheroen As String = comandoConsulta.ExecuteScalar()

                        If ficheroen Is Nothing Then
                            Dim almFac As Boolean
                            If Not MensajeFacturacionTemp.Facturas.FacturaATR Is Nothing Then
                                almFac = False
                                ' The motive and the invoice date come from the same first invoice
                                ' whose number was used above.
                                tipoFacturacion = MensajeFacturacionTemp.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.MotivoFacturacion
                                fechaFactura = MensajeFacturacionTemp.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.FechaFactura
                            Else
                                almFac = True
                                tipoFacturacion = MensajeFacturacionTemp.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.MotivoFacturacion
                                fechaFactura = MensajeFacturacionTemp.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.FechaFactura
                            End If

                            '####################################################################################
                            '################ VALIDACIONES FACTURACION Y SERVICIOS ADICIONALES ##################
                            '####################################################################################
                            Select Case tipoFacturacion.ToString
                                ' ToString on the motive enum gives member names such as Item01.
                                ' Each one maps to a category stored in @tipo and a description
                                ' stored in @codTipo.
                                Case "Item01"
                                    TipoFacturas = "Energia"
                                    CodigoTipo = "Normal"
                                Case "Item02"
                                    TipoFacturas = "Energia"
                                    CodigoTipo = "Modificación de Contrato"
                                Case "Item03"
                                    TipoFacturas = "Energia"
                                    CodigoTipo = "Baja de Contrato"
                                Case "Item04"
                                    TipoFacturas = "Varios"
                                    CodigoTipo = "Derechos de Contratación"
                                Case "Item05"
                                    TipoFacturas = "Varios"
                                    CodigoTipo = "Depósito de Garantía"
                                Case "Item06"
                                    TipoFacturas = "Energia"
                                    CodigoTipo = "Inspección"
                                Case "Item07"
                                    TipoFacturas = "Varios"
                                    CodigoTipo = "Atenciones(verificaciones)"
                                Case "Item08"
                                    TipoFacturas = "Varios"
                                    CodigoTipo = "Indemnización"
                                Case "Item09"
                                    TipoFacturas = "Varios"
                                    CodigoTipo = "Intereses de demora"
                                Case "Item10"
                                    TipoFacturas = "Varios"
                                    CodigoTipo = "Servicios"
                                Case "Item11"
                                    '11 Reclamación Importe Facturación Anterior 
                                    TipoFacturas = "Energia"
                                    CodigoTipo = "Inspección" 'Inspecciones--> 11 Reclamación Importe Facturación Anterior 
                                ' A motive that is not listed is still imported, with the
                                ' placeholder category Sin tipo and code 00.
                                Case Else
                                    TipoFacturas = "Sin tipo"
                                    CodigoTipo = "00"
                            End Select

                            ' Every new file starts as Abierto. Only incidences 1, 2 and 3 below
                            ' turn it to Rechazado; the invoice-type incidences leave it
                            ' unchanged.
                            EstadoFichero = "Abierto"
                            ' Date.Now.Date keeps only the day and drops the time of import.
                            fecha = Date.Now.Date
                            Dim aliasClienteTemp As String
                            ' Only the first 20 characters of the CUPS are used as a LIKE prefix.
                            ' For a 22-character CUPS, the pattern is its first 20 characters
                            ' followed by %, so it matches any stored CUPS that shares those 20
                            ' characters.
                            If cups.Length > 20 Then
                                aliasClienteTemp = cups.Substring(0, 20)
                            Else
                                aliasClienteTemp = cups
                            End If

                            ' The subscriber lookup runs in up to three steps. When
                            ' ProrratearLecturasCambioTitular returns 1, only Alta rows with
                            ' ApliMax equal to P qualify; otherwise Alta rows with any ApliMax
                            ' except T, including null, qualify.
                            If ProrratearLecturasCambioTitular() = 1 Then
                                comandoConsulta = New SqlClient.SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Alta' and isnull(Abonados.ApliMax,'')='P'", db)
                            Else
                                comandoConsulta = New SqlClient.SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Alta' and isnull(Abonados.ApliMax,'')<>'T' ", db)
                            End If

                            comandoConsulta.Parameters.Add("@cups", SqlDbType.NVarChar).Value = aliasClienteTemp & "%"
                            comandoConsulta.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa

                            ' ExecuteScalar returns Nothing when nothing matches, and assigning
                            ' that to an Integer gives 0, which the fallback steps below read as
                            ' not found.
                            codigoAbonado = comandoConsulta.ExecuteScalar
                            ' The second step runs only when the first function returns 1: it
                            ' takes any Alta subscriber with the CUPS prefix, latest FechaBaja
                            ' first.
                            If codigoAbonado = 0 And ProrratearLecturasCambioTitular() = 1 Then
                                comandoConsulta = New SqlClient.SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Alta'  order by Abonados.FechaBaja desc ", db)

                                comandoConsulta.Parameters.Add("@cups", SqlDbType.NVarChar).Value = aliasClienteTemp & "%"
                                comandoConsulta.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                codigoAbonado = comandoConsulta.ExecuteScalar
                            End If
                            ' The last step takes a subscriber already in Baja, most recent
                            ' FechaBaja first. If this also finds nothing, the invoice is inserted
                            ' with client code 0, and no incidence is raised for that here.
                            If codigoAbonado = 0 Then
                                comandoConsulta = New SqlClient.SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Baja'  order by Abonados.FechaBaja desc ", db)

                                comandoConsulta.Parameters.Add("@cups", SqlDbType.NVarChar).Value = aliasClienteTemp & "%"
                                comandoConsulta.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                codigoAbonado = comandoConsulta.ExecuteScalar
                            End If

                            '#################################################################################################################################################################################################################
                            ' ############################################################## Comprobamos el CodigoREE ################################################################################################
                            '#################################################################################################################################################################################################################
                            Dim incidencia As Integer = 0
                            ' incidencia keeps only the first incidence found, because each check
                            ' sets it only while it is still 0, whereas textoIncidencias collects
                            ' the text of every incidence. The checks run in a fixed order, so
                            ' codes 1, 2 and 3 always take precedence over the invoice-type codes.
                            Dim codigoREE As String = ""
                            codigoREE = MensajeFacturacionTemp.Cabecera.CodigoREEEmpresaEmisora
                            ' The sender REE code must be registered as a distributor for this
                            ' company; otherwise incidence 1 rejects the file.
                            Dim comandoREE As SqlClient.SqlCommand = New SqlClient.SqlCommand("select empresa from EmpresasDistribuidoras where empresa=" & CodigoEmpresa & " and codigo=@codigo", db)
                            comandoREE.Parameters.Add("@codigo", SqlDbType.NVarChar).Value = codigoREE
                            Dim ficheroEmpresasDistribuidoras As Object = comandoREE.ExecuteScalar()
                            If ficheroEmpresasDistribuidoras Is Nothing Then
                                ' dv points to the same view as dvIncidencias, so setting
                                ' RowFilter here replaces the filter left by any earlier check.
                                dv = dvIncidencias
                                dv.RowFilter = "Codigo=1"
                                ' incidencia is always 0 at this first check, so a failure here
                                ' always makes 1 the stored code.
                                If incidencia = 0 Then
                                    incidencia = 1
                                    EstadoFichero = "Rechazado"
                                End If
                                textoIncidencias += dv(0)("Texto") & ". "
                            End If

                            '#################################################################################################################################################################################################################
                            ' ############################################################## Comprobamos el CodigoDestino para ver si es el nuestro ################################################
                            '#################################################################################################################################################################################################################
                            Dim codigoDestino As String = ""
                            codigoDestino = MensajeFacturacionTemp.Cabecera.CodigoREEEmpresaDestino
                            ' The destination REE code must be one of this company's own retailer
                            ' codes; otherwise incidence 2 rejects the file.
                            Dim comandoCodigoDestino As SqlClient.SqlCommand = New SqlClient.SqlCommand("select empresa from Comercializadoras where empresa=" & CodigoEmpresa & " and codigo=@codigo", db)
                            comandoCodigoDestino.Parameters.Add("@codigo", SqlDbType.NVarChar).Value = codigoDestino
                            Dim comprobarCodigoDestino As Object = comandoCodigoDestino.ExecuteScalar()
                            If comprobarCodigoDestino Is Nothing Then
                                dv = dvIncidencias
                                dv.RowFilter = "Codigo=2"
                                ' Code 2 becomes the stored code only when the sender check
                                ' passed; otherwise the file keeps code 1 and just gains this
                                ' text.
                                If incidencia = 0 Then
                                    incidencia = 2
                                    EstadoFichero = "Rechazado"
                                End If
                                textoIncidencias += dv(0)("Texto") & ". "
                            End If

                            '#################################################################################################################################################################################################################
                            ' ############################################################## Comprobamos el CUPS que sea el que tenemos contratado ################################################
                            '#################################################################################################################################################################################################################
                            Dim comandoCups As SqlClient.SqlCommand = New SqlClient.SqlCommand("select cups from abonados where empresa=" & CodigoEmpresa & " and cups like @cups", db)
                            ' Any subscriber with the CUPS prefix satisfies this check, whatever
                            ' its condAbo, so a CUPS found only among Baja subscribers still
                            ' passes; otherwise incidence 3 rejects the file.
                            comandoCups.Parameters.Add("@cups", SqlDbType.NVarChar).Value = aliasClienteTemp & "%"
                            Dim comprobarCups As Object = comandoCups.ExecuteScalar()
                            If comprobarCups Is Nothing Then
                                dv = dvIncidencias
                                dv.RowFilter = "Codigo=3"
                                If incidencia = 0 Then
                                    incidencia = 3
                                    EstadoFichero = "Rechazado"
                                End If
                                textoIncidencias += dv(0)("Texto") & ". "
                            End If

                            '#######################################################################################################################################################################################################################
                            ' ############################################################# Validamos que el tipo de factura sea N, G o C #################################################
                            '#######################################################################################################################################################################################################################
                            If Not MensajeFacturacionTemp.Facturas.FacturaATR Is Nothing Then

                                ' Type N raises nothing, G raises 21, C raises 22, and any other
                                ' type raises 10. None of these changes EstadoFichero, and all of
                                ' these codes still send the file to Aceptados.
                                If Not MensajeFacturacionTemp.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura = FacturacionV3.TipoFactura.N And Not MensajeFacturacionTemp.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura = FacturacionV3.TipoFactura.G And Not MensajeFacturacionTemp.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura = FacturacionV3.TipoFactura.C Then
                                    dv = dvIncidencias
                                    dv.RowFilter = "Codigo=10"
                                    If incidencia = 0 Then
                                        incidencia = 10
                                    End If
                                    textoIncidencias += dv(0)("Texto") & ". "
                                ElseIf MensajeFacturacionTemp.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura = FacturacionV3.TipoFactura.G Then
                                    dv = dvIncidencias
                                    dv.RowFilter = "Codigo=21"
                                    If incidencia = 0 Then
                                        incidencia = 21
                                    End If
                                    textoIncidencias += dv(0)("Texto") & ". "
                                ElseIf MensajeFacturacionTemp.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura = FacturacionV3.TipoFactura.C Then
                                    dv = dvIncidencias
                                    dv.RowFilter = "Codigo=22"
                                    If incidencia = 0 Then
                                        incidencia = 22
                                    End If
                                    textoIncidencias += dv(0)("Texto") & ". "
                                End If
                            Else
                                ' The same type rules are applied to the first OtrasFacturas entry
                                ' when the message has no FacturaATR.
                                If Not MensajeFacturacionTemp.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura = FacturacionV3.TipoFactura.N And Not MensajeFacturacionTemp.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura = FacturacionV3.TipoFactura.G And Not MensajeFacturacionTemp.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura = FacturacionV3.TipoFactura.C Then
                                    dv = dvIncidencias
                                    dv.RowFilter = "Codigo=10"
                                    If incidencia = 0 Then
                                        incidencia = 10
                                    End If
                                    textoIncidencias += dv(0)("Texto") & ". "
                                ElseIf MensajeFacturacionTemp.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura = FacturacionV3.TipoFactura.G Then
                                    dv = dvIncidencias
                                    dv.RowFilter = "Codigo=21"
                                    If incidencia = 0 Then
                                        incidencia = 21
                                    End If
                                    textoIncidencias += dv(0)("Texto") & ". "
                                ElseIf MensajeFacturacionTemp.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura = FacturacionV3.TipoFactura.C Then
                                    dv = dvIncidencias
                                    dv.RowFilter = "Codigo=22"
                                    If incidencia = 0 Then
                                        incidencia = 22
                                    End If
                                    textoIncidencias += dv(0)("Texto") & ". "
                                End If
                            End If




                            ' VALUES is positional, so the fifteen parameters must follow the
                            ' FacturasXML column order. The Add calls below can come in any order
                            ' because parameters are matched by name.
                            Dim cmdInsert As SqlClient.SqlCommand = New SqlClient.SqlCommand("INSERT into FacturasXML VALUES (@empresa, @nombre, @fecha, @tipo, @codTipo, @estado, @cups, @codCliente, @codEmisora, @numFac, @feChaFactura, @fichero, @codigoIncidencia, @textoIncidencia,@Retardo)", db)
                            cmdInsert.Parameters.Add("@nombre", SqlDbType.NVarChar).Value = nombreFichero.ToString()
                            cmdInsert.Parameters.Add("@fecha", SqlDbType.DateTime).Value = fecha
                            cmdInsert.Parameters.Add("@estado", SqlDbType.NVarChar).Value = EstadoFichero
                            cmdInsert.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = TipoFacturas
                            cmdInsert.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = CodigoTipo
                            ' The full CUPS is stored here, not the 20-character prefix used for
                            ' the lookups.
                            cmdInsert.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups
                            cmdInsert.Parameters.Add("@codCliente", SqlDbType.Int).Value = codigoAbonado
                            cmdInsert.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = codEmisora
                            cmdInsert.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = numFactura
                            cmdInsert.Parameters.Add("@fechaFactura", SqlDbType.DateTime).Value = fechaFactura
                            ' The parameter ends up holding the XML text read from the file, as a
                            ' string.
                            cmdInsert.Parameters.AddWithValue("@fichero", SqlDbType.Xml).Value = DatosFichero
                            cmdInsert.Parameters.Add("@codigoIncidencia", SqlDbType.Int).Value = incidencia
                            cmdInsert.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                            ' textoIncidencias holds one sentence per incidence, each followed by
                            ' a period and a space, or stays empty when the file passed every
                            ' check.
                            cmdInsert.Parameters.Add("@textoIncidencia", SqlDbType.NVarChar).Value = textoIncidencias

                            '###########################################################################################################################################################
                            ' ############################## Validamos si es FV21 retardo 3.0 aniadir Campo Retardo = "S" nuevo campo en base de datos XMLFacturas ######################
                            '###########################################################################################################################################################
                            Dim retardoFV As Boolean = False
                            ' Retardo is S when the first FacturaATR contains a
                            ' ConceptoRepercutible of 86 or 87, and N otherwise. For OtrasFacturas
                            ' messages FacturaATR is Nothing, so the loop throws at once and the
                            ' empty Catch leaves retardoFV False.
                            Try
                                For Each itemGasoducto As FacturacionV3.ConceptoRepercutibleFact In MensajeFacturacionTemp.Facturas.FacturaATR(0).ConceptoRepercutible
                                    ' An error on a single concept is ignored, and the loop goes
                                    ' on with the next one.
                                    Try

                                        Dim conceptoRepercutible As FacturacionV3.ConceptoRepercutible = itemGasoducto.ConceptoRepercutible
                                        ' Enum names look like Item86, and removing Item leaves
                                        ' the bare code, so Item86 becomes 86.
                                        conceptoAbono = conceptoRepercutible.ToString

                                        conceptoAbono = Replace(conceptoAbono, "Item", "")
                                        If conceptoAbono = "86" Or conceptoAbono = "87" Then
                                            retardoFV = True
                                            cmdInsert.Parameters.Add("@Retardo", SqlDbType.NVarChar).Value = "S"
                                            ' Leaving the loop right after adding @Retardo means
                                            ' the parameter is added only once, even if more
                                            ' matching concepts follow.
                                            Exit For
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Next
                            Catch ex As Exception

                            End Try
                            ' Exactly one of the two paths adds @Retardo, so the insert always
                            ' gets its fifteenth parameter.
                            If retardoFV = False Then cmdInsert.Parameters.Add("@Retardo", SqlDbType.NVarChar).Value = "N"
                            cmdInsert.ExecuteNonQuery()

                            ' Only inserted files are counted, whether accepted or rejected;
                            ' repeats and unreadable files are not.
                            importado = importado + 1


                            'Si no hay ninguna incidencia o solo hay incidencias de tipo de factura, colocamos el fichero como aceptado. El resto, como rechazado
                            If incidencia = 0 Or incidencia = 10 Or incidencia = 21 Or incidencia = 22 Then
                                ' The file is loaded and saved again, which makes a copy. Nothing
                                ' in this method deletes or moves the source file.
                                Dim xmlDoc As New Xml.XmlDocument
                                xmlDoc.XmlResolver = Nothing
                                xmlDoc.Load(File.FullName)
                                ' The folder path is AppPath(True) plus FacturasXML, a year-month
                                ' folder and a year-month-day folder, with month and day not
                                ' zero-padded; for day 5 of month 3 the last two parts end in -3
                                ' and -3-5. A missing folder is created before saving, and Save
                                ' overwrites a file with the same name already there.
                                If Not Directory.Exists(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados") Then
                                    Directory.CreateDirectory(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados")
                                End If
                                xmlDoc.Save(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados\" & File.Name)
                                xmlDoc = Nothing
                                File = Nothing
                                MensajeFacturacionTemp = Nothing
                                DatosFichero = Nothing
                                objHelper = Nothing
                            Else
                                ' Files whose stored code is 1, 2 or 3 are copied into the
                                ' Rechazados folder, which sits beside Aceptados and is built the
                                ' same way.
                                Dim xmlDoc As New Xml.XmlDocument
                                xmlDoc.XmlResolver = Nothing
                                xmlDoc.Load(File.FullName)
                                If Not Directory.Exists(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados") Then
                                    Directory.CreateDirectory(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados")
                                End If
                                xmlDoc.Save(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados\" & File.Name)
                                xmlDoc = Nothing
                                File = Nothing
                                MensajeFacturacionTemp = Nothing
                                DatosFichero = Nothing
                                objHelper = Nothing
                            End If
                            '######################################################################################################################################################################################################
                        Else
                            'Si està dado de alta, lo mostramos y pasamos al siguiente
                            MessageBox.Show("El fichero " & nombreFichero.ToString & " ya está en la base de datos.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            ' A repeat is copied to Repetidos after the message, and the database
                            ' is not touched for it.
                            Dim xmlDoc As New Xml.XmlDocument
                            xmlDoc.XmlResolver = Nothing
                            xmlDoc.Load(File.FullName)
                            If Not Directory.Exists(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos") Then
                                Directory.CreateDirectory(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos")
                            End If
                            xmlDoc.Save(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos\" & File.Name)
                            xmlDoc = Nothing
                            File = Nothing
                            MensajeFacturacionTemp = Nothing
                            DatosFichero = Nothing
                            objHelper = Nothing
                        End If
                    End If
                    ' These references are cleared after every pass, whichever branch ran, so
                    ' nothing from this file reaches the next iteration.
                    File = Nothing
                    MensajeFacturacionTemp = Nothing
                    dataXML = Nothing
                    DatosFichero = Nothing
                    objHelper = Nothing

                Next j

                ' The singular wording is used only for exactly one import; zero and any higher
                ' count use the plural.
                If importado = 1 Then
                    MessageBox.Show("Importado " & importado & " fichero", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf importado <> 1 Then
                    MessageBox.Show("Importados " & importado & " ficheros", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            End If
            ' The grid reloads after an import, and also when the user declined it.
            CargaGrid()
        Catch ex As Exception
            ' Any exception not handled inside the loop ends up here and shows only its message;
            ' files processed before it keep their rows and copies.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class
