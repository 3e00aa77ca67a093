' Imports a chosen list of invoice XML files into the FacturasXML table after the user confirms,
' handling one file at a time. Each file is read with external resolution off, deserialized into a
' FacturacionTD.MensajeFacturacion and checked for a duplicate by company, invoice code and
' emitter code. It is then classified, matched to a customer by CUPS prefix and checked against
' distributor, retailer, CUPS and invoice-type rules whose texts come from IncidenciasXMLFacturas.
' The first incidence found becomes the stored code, while all incidence texts build up in the
' shared textoIncidencias field, which is cleared for each file. Every parsed file is saved into a
' dated Aceptados, Rechazados or Repetidos folder, and the number of inserted rows is reported
' before CargaGrid runs.
Imports System.IO
Imports Ionic.Zip
Imports System.Xml.Serialization
Partial Public Class FacturasXmlTD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' t counts only rows actually inserted and starts at Integer's default 0, so duplicates and
    ''' unreadable files never add to the final message.
    ''' </summary>
    Private Sub ImportaSeleccion()
        Dim t As Integer
        Try
            Dim selectedIndex As Integer
            ' Every command below runs on db, so conectar is called before any query; an exception
            ' raised here goes straight to the outer handler.
            conectar()
            Dim c As Integer = lbFicheros.Count()
            ' An empty list warns and leaves through Exit Sub, which also skips the CargaGrid call
            ' at the end.
            If lbFicheros.Count = 0 Then
                MessageBox.Show("No hay ficheros en esta ruta", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            Else
                ' Declining the prompt touches no file and falls through to CargaGrid.
                If MessageBox.Show("¿Desea importar " & lbFicheros.Count & " ficheros?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = vbYes Then
                    ' The incidence catalogue is read once for the whole run; dvw is later
                    ' filtered by its Codigo column, and the first matching row's Texto supplies
                    ' each incidence description.
                    Dim cmddw As New SqlClient.SqlCommand("SELECT * FROM IncidenciasXMLFacturas", db)
                    Dim dad As New SqlClient.SqlDataAdapter(cmddw)
                    Dim cb As New SqlClient.SqlCommandBuilder(dad)
                    Dim dtw As New DataTable()
                    dad.Fill(dtw)
                    Dim dvw As New DataView(dtw)
                    ' Files are handled in list order; iterations share only t, the
                    ' textoIncidencias field and the catalogue view.
                    For i As Integer = 0 To lbFicheros.Count - 1
                        Dim miXML As IO.FileInfo = New IO.FileInfo(lbFicheros.Item(i).ToString)

                        Dim nombre As String
                        Dim fecha As Date, tipo, estado, codTipo As String
                        Dim codCliente, numFac As Integer
                        Dim fechaInicio, fechaFinal As Date, fechaFactura As Date
                        Dim correcto As Boolean = True
                        ' textoIncidencias is a form field, so it must be cleared here or one
                        ' file's incidence texts would be carried into the next file's row.
                        textoIncidencias = ""
                        Dim lectorXml As New System.Xml.XmlTextReader(miXML.FullName)
                        ' With no resolver the reader does not fetch external DTDs or entities
                        ' that the file refers to.
                        lectorXml.XmlResolver = Nothing
                        Dim xmlfile As SqlTypes.SqlXml = Nothing
                        Dim xml As String = Nothing
                        Dim facturas As New FacturacionTD.MensajeFacturacion

                        Dim reader As New XmlHelper
                        Try
                            Try
                                ' SqlXml reads the whole document through the reader, so a
                                ' malformed file fails here before deserialization; the Finally
                                ' closes the reader either way, releasing the file before it is
                                ' reloaded for saving.
                                xmlfile = New SqlTypes.SqlXml(lectorXml)
                                xml = xmlfile.Value
                            Finally
                                lectorXml.Close()
                            End Try
                            ' A file that is not well-formed XML or does not deserialize is only
                            ' reported. It is not inserted, not counted and not copied to any folder.
                            facturas = reader.Deserialize(New XmlSerializer(New FacturacionTD.MensajeFacturacion().GetType), xml)
                        Catch ex As Exception
                            MessageBox.Show("El fichero " & miXML.Name & " no es el tipo de fichero esperado.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                            correcto = False
                        End Try
                        If correcto Then

                            Dim motivoFactura As FacturacionTD.MotivoFacturacion
                            Dim fact As FacturacionTD.FacturaATR
                            Dim factOtras As FacturacionTD.OtrasFacturas
                            Dim otras As Boolean
                            motivoFactura = Nothing
                            nombre = miXML.Name
                            Dim tipoFac As String
                            Dim codigoEmp As Integer
                            Dim fechafac As Date
                            Dim codigofactura As String


                            ' Only the first invoice of either list is read. FacturaATR takes
                            ' precedence; without it OtrasFacturas(0) is used, and if both are
                            ' absent the access throws and the outer handler stops the run.
                            If Not facturas.Facturas.FacturaATR Is Nothing Then
                                codigofactura = facturas.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.CodigoFiscalFactura
                            Else
                                codigofactura = facturas.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.CodigoFiscalFactura
                            End If

                            Dim codEmisora As String
                            ' The same emitter REE code is stored in the row and checked again for
                            ' incidence 1.
                            codEmisora = facturas.Cabecera.CodigoREEEmpresaEmisora
                            Dim Cups As String = facturas.Cabecera.CUPS
                            Dim existe As String
                            ' A row with the same company, invoice code and emitter code marks the
                            ' file as already imported; ExecuteScalar returns Nothing only when no
                            ' row matches.
                            Dim cmdExrepetido As New SqlClient.SqlCommand("Select * from FacturasXML where Empresa=@empresa and NumFactura = @numFac and codEmisora=@codEmisora", db)
                            cmdExrepetido.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = codigofactura
                            cmdExrepetido.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = codEmisora
                            cmdExrepetido.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                            ' A timeout of 0 makes the command wait without limit.
                            cmdExrepetido.CommandTimeout = 0
                            existe = cmdExrepetido.ExecuteScalar
                            If existe Is Nothing Then

                                ' otras records which list the invoice came from; reason and date
                                ' come from the same first invoice that supplied codigofactura.
                                If Not facturas.Facturas.FacturaATR Is Nothing Then
                                    otras = False
                                    motivoFactura = facturas.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.MotivoFacturacion
                                    fechafac = facturas.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.FechaFactura
                                Else
                                    otras = True
                                    motivoFactura = facturas.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.MotivoFacturacion
                                    fechafac = facturas.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.FechaFactura
                                End If

                                Dim titulo, tipoinc As String


                                ' The enum value's member name selects tipo and codTipo: Item01 to
                                ' Item03, Item06 and Item11 are Energia; Item04, Item05 and Item07
                                ' to Item10 are Varios; any other name gives Sin tipo with code
                                ' 00. For example Item02 stores Energia with Modificación de
                                ' Contrato.
                                Select Case motivoFactura.ToString
                                    Case "Item01"
                                        tipo = "Energia"
                                        codTipo = "Normal"
                                    Case "Item02"
                                        tipo = "Energia"
                                        codTipo = "Modificación de Contrato"
                                    Case "Item03"
                                        tipo = "Energia"
                                        codTipo = "Baja de Contrato"
                                    Case "Item04"
                                        tipo = "Varios"
                                        codTipo = "Derechos de Contratación"
                                    Case "Item05"
                                        tipo = "Varios"
                                        codTipo = "Depósito de Garantía"
                                    Case "Item06"
                                        tipo = "Energia"
                                        codTipo = "Inspección"
                                    Case "Item07"
                                        tipo = "Varios"
                                        codTipo = "Atenciones(verificaciones)"
                                    Case "Item08"
                                        tipo = "Varios"
                                        codTipo = "Indemnización"
                                    Case "Item09"
                                        tipo = "Varios"
                                        codTipo = "Intereses de demora"
                                    Case "Item10"
                                        tipo = "Varios"
                                        codTipo = "Servicios"
                                    Case "Item11"
                                        tipo = "Energia"
                                        codTipo = "Inspección"


                                    Case Else
                                        tipo = "Sin tipo"
                                        codTipo = "00"
                                End Select

                                ' Every inserted file starts as Abierto; only incidences 1, 2 and
                                ' 3 below change it to Rechazado.
                                estado = "Abierto"
                                Dim fechaHoy As Date
                                ' Import date without the time of day, stored as @fecha.
                                fechaHoy = Date.Now.Date


                                'codCliente
                                Dim cups20
                                ' The CUPS is cut to at most 20 characters and later matched with
                                ' a trailing %, so any stored CUPS starting with those characters
                                ' matches. A 22-character CUPS is looked up as its first 20
                                ' characters followed by %.
                                If Cups.Length > 20 Then
                                    cups20 = Cups.Substring(0, 20)
                                Else
                                    cups20 = Cups
                                End If
                                Dim cmdCliente As SqlClient.SqlCommand
                                ' With the flag at 1 the first try takes only active customers
                                ' whose ApliMax is P; otherwise active customers whose ApliMax is
                                ' anything but T, a NULL counting as an empty string and so
                                ' accepted.
                                If Me.ProrratearLecturasCambioTitular = 1 Then
                                    cmdCliente = New SqlClient.SqlCommand("Select CodAbonado from Abonados where Abonados.empresa=@empresa and CUPS like @cups and condAbo='Alta' and isnull(Abonados.ApliMax,'')='P'", db)
                                Else
                                    cmdCliente = New SqlClient.SqlCommand("Select CodAbonado from Abonados where Abonados.empresa=@empresa and CUPS like @cups and condAbo='Alta' and isnull(Abonados.ApliMax,'')<>'T' ", db)
                                End If

                                cmdCliente.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups20 & "%"
                                cmdCliente.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                ' When no customer matches, ExecuteScalar returns Nothing, which
                                ' becomes 0 in the Integer codCliente; that 0 triggers the
                                ' fallbacks below.
                                codCliente = cmdCliente.ExecuteScalar
                                ' Second try, flag 1 only: any active customer with the CUPS
                                ' prefix, latest FechaBaja first, since ExecuteScalar keeps only
                                ' the first row.
                                If codCliente = 0 And Me.ProrratearLecturasCambioTitular = 1 Then
                                    cmdCliente = New SqlClient.SqlCommand("Select CodAbonado from Abonados where Abonados.empresa=@empresa and CUPS like @cups and condAbo='Alta'  order by Abonados.FechaBaja desc ", db)
                                    cmdCliente.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups20 & "%"
                                    cmdCliente.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                    codCliente = cmdCliente.ExecuteScalar
                                End If
                                ' Last try for either flag value: the customer in Baja condition
                                ' with the latest FechaBaja. If every try finds nothing, 0 is
                                ' inserted as codCliente.
                                If codCliente = 0 Then
                                    cmdCliente = New SqlClient.SqlCommand("Select CodAbonado from Abonados where Abonados.empresa=@empresa and CUPS like @cups and condAbo='Baja'  order by Abonados.FechaBaja desc ", db)
                                    cmdCliente.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups20 & "%"
                                    cmdCliente.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                    codCliente = cmdCliente.ExecuteScalar
                                End If
                                ' codigoIncidencia keeps the first incidence found, in the order
                                ' 1, 2, 3, then the type check; later ones only add their text. A
                                ' file whose emitter and CUPS are both unknown stores code 1,
                                ' state Rechazado and both texts.
                                Dim codigoIncidencia As Integer = 0
                                Dim calve As String = ""
                                Dim codigoEm As String = ""
                                codigoEm = facturas.Cabecera.CodigoREEEmpresaEmisora
                                ' Incidence 1: the emitter's REE code is not among this company's
                                ' EmpresasDistribuidoras.
                                Dim cmdEmpre As New SqlClient.SqlCommand("select empresa from EmpresasDistribuidoras where empresa=@empresa and codigo=@codigo", db)
                                cmdEmpre.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                cmdEmpre.Parameters.Add("@codigo", SqlDbType.NVarChar).Value = codigoEm
                                ' Only whether a row comes back matters, not its value.
                                Dim existeEmp = cmdEmpre.ExecuteScalar
                                'CodigoREEEmpresaEmisora
                                If existeEmp Is Nothing Then

                                    ' If the catalogue has no row for the filtered code, Item(0)
                                    ' throws and the outer handler ends the whole run, leaving
                                    ' rows inserted earlier in place.
                                    dvw.RowFilter = "Codigo=1"
                                    If codigoIncidencia = 0 Then
                                        codigoIncidencia = 1
                                        estado = "Rechazado"
                                    End If
                                    ' Each text is followed by a period and a space, so several
                                    ' incidences read as consecutive sentences in one field.
                                    textoIncidencias += dvw.Item(0).Item("Texto") & ". "

                                End If
                                Dim codigoEm2 As String = ""
                                codigoEm2 = facturas.Cabecera.CodigoREEEmpresaDestino
                                ' Incidence 2: the destination REE code is not among this
                                ' company's Comercializadoras.
                                Dim cmdEmpre2 As New SqlClient.SqlCommand("select empresa from Comercializadoras where empresa=@empresa and codigo=@codigo", db)
                                cmdEmpre2.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                cmdEmpre2.Parameters.Add("@codigo", SqlDbType.NVarChar).Value = codigoEm2
                                Dim existeEmp2 = cmdEmpre2.ExecuteScalar
                                If existeEmp2 Is Nothing Then

                                    dvw.RowFilter = "Codigo=2"
                                    If codigoIncidencia = 0 Then
                                        codigoIncidencia = 2
                                        estado = "Rechazado"
                                    End If
                                    textoIncidencias += dvw.Item(0).Item("Texto") & ". "

                                End If

                                'Cups no existe
                                Dim cmdCups As New SqlClient.SqlCommand("select cups from abonados where empresa=@empresa and cups like @cups", db)
                                ' Incidence 3: no customer of any condition has a CUPS starting
                                ' with the prefix; unlike the customer lookup, this ignores
                                ' condAbo and ApliMax.
                                cmdCups.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                cmdCups.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups20 & "%"
                                Dim existeCups = cmdCups.ExecuteScalar
                                If existeCups Is Nothing Then

                                    dvw.RowFilter = "Codigo=3"
                                    If codigoIncidencia = 0 Then
                                        codigoIncidencia = 3
                                        estado = "Rechazado"
                                    End If
                                    textoIncidencias += dvw.Item(0).Item("Texto") & ". "

                                End If

                                'Tipo factura
                                'tipoFacturaATR ... debe de ser N
                                If Not facturas.Facturas.FacturaATR Is Nothing Then
                                    ' Type N raises nothing, G gives incidence 21, C gives 22 and
                                    ' any other type gives 10. None of these sets Rechazado, so if
                                    ' none of 1 to 3 fired the file keeps Abierto and is saved as
                                    ' accepted.
                                    If facturas.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura <> FacturacionTD.TipoFactura.N And facturas.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura <> FacturacionTD.TipoFactura.G And facturas.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura <> FacturacionTD.TipoFactura.C Then


                                        dvw.RowFilter = "Codigo=10"
                                        If codigoIncidencia = 0 Then
                                            codigoIncidencia = 10
                                        End If
                                        textoIncidencias += dvw.Item(0).Item("Texto") & ". "

                                    ElseIf facturas.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura = FacturacionTD.TipoFactura.G Then


                                        dvw.RowFilter = "Codigo=21"
                                        If codigoIncidencia = 0 Then
                                            codigoIncidencia = 21
                                        End If
                                        textoIncidencias += dvw.Item(0).Item("Texto") & ". "

                                    ElseIf facturas.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura = FacturacionTD.TipoFactura.C Then


                                        dvw.RowFilter = "Codigo=22"
                                        If codigoIncidencia = 0 Then
                                            codigoIncidencia = 22
                                        End If
                                        textoIncidencias += dvw.Item(0).Item("Texto") & ". "

                                    End If

                                Else
                                    ' Same type rules for an OtrasFacturas invoice, read from its
                                    ' own general data.
                                    If facturas.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura <> FacturacionTD.TipoFactura.N And facturas.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura <> FacturacionTD.TipoFactura.G And facturas.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura <> FacturacionTD.TipoFactura.C Then


                                        dvw.RowFilter = "Codigo=10"
                                        If codigoIncidencia = 0 Then
                                            codigoIncidencia = 10
                                        End If
                                        textoIncidencias += dvw.Item(0).Item("Texto") & ". "

                                    ElseIf facturas.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura = FacturacionTD.TipoFactura.G Then


                                        dvw.RowFilter = "Codigo=21"
                                        If codigoIncidencia = 0 Then
                                            codigoIncidencia = 21
                                        End If
                                        textoIncidencias += dvw.Item(0).Item("Texto") & ". "

                                    ElseIf facturas.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura = FacturacionTD.TipoFactura.C Then


                                        dvw.RowFilter = "Codigo=22"
                                        If codigoIncidencia = 0 Then
                                            codigoIncidencia = 22
                                        End If
                                        textoIncidencias += dvw.Item(0).Item("Texto") & ". "

                                    End If
                                End If

                                ' VALUES is positional, so these 15 parameters must stay in the
                                ' column order of FacturasXML; parameters are bound by name, so
                                ' the order in which they are added below does not matter.
                                Dim cmdInsert As New SqlClient.SqlCommand("INSERT into FacturasXML VALUES (@empresa, @nombre, @fecha, @tipo, @codTipo, @estado, @cups, @codCliente, @codEmisora, @numFac, @feChaFactura, @fichero, @codigoIncidencia, @textoIncidencia,@Retardo)", db)
                                cmdInsert.Parameters.Add("@nombre", SqlDbType.NVarChar).Value = nombre.ToString
                                cmdInsert.Parameters.Add("@fecha", SqlDbType.DateTime).Value = fechaHoy
                                cmdInsert.Parameters.Add("@estado", SqlDbType.NVarChar).Value = estado
                                cmdInsert.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = tipo
                                cmdInsert.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = codTipo
                                cmdInsert.Parameters.Add("@cups", SqlDbType.NVarChar).Value = Cups
                                cmdInsert.Parameters.Add("@codCliente", SqlDbType.Int).Value = codCliente
                                cmdInsert.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = codEmisora
                                cmdInsert.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = codigofactura
                                cmdInsert.Parameters.Add("@fechaFactura", SqlDbType.DateTime).Value = fechafac
                                ' AddWithValue receives SqlDbType.Xml as its initial value; the
                                ' assignment replaces it with the XML text read earlier, and the
                                ' parameter type follows from that string.
                                cmdInsert.Parameters.AddWithValue("@fichero", SqlDbType.Xml).Value = xml
                                cmdInsert.Parameters.Add("@codigoIncidencia", SqlDbType.Int).Value = codigoIncidencia
                                cmdInsert.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                cmdInsert.Parameters.Add("@textoIncidencia", SqlDbType.NVarChar).Value = textoIncidencias
                                ' @Retardo must be added exactly once; result tells the code after
                                ' the loop whether the loop already added it.
                                Dim result As Boolean = False
                                Try
                                    ' Only the first FacturaATR's concepts are scanned. For an
                                    ' OtrasFacturas file FacturaATR is Nothing, the access throws,
                                    ' the surrounding Try swallows it and Retardo ends up N.
                                    For Each concepto As FacturacionTD.ConceptoRepercutibleFact In facturas.Facturas.FacturaATR(0).ConceptoRepercutible

                                        Try

                                            Dim cod As FacturacionTD.ConceptoRepercutible = concepto.ConceptoRepercutible

                                            ' The member name without the Item prefix is compared
                                            ' as text, so Item86 or Item87 gives S; Exit For stops
                                            ' the scan so the parameter is not added twice.
                                            Dim cod2 As String = cod.ToString
                                            cod2 = Replace(cod2, "Item", "")
                                            If cod2 = "86" Or cod2 = "87" Then
                                                result = True
                                                cmdInsert.Parameters.Add("@Retardo", SqlDbType.NVarChar).Value = "S"
                                                Exit For
                                            End If
                                        Catch ex As Exception
                                        End Try

                                    Next
                                Catch ex As Exception

                                End Try
                                If result = False Then
                                    cmdInsert.Parameters.Add("@Retardo", SqlDbType.NVarChar).Value = "N"
                                End If
                                ' The row is written before any folder copy is made, so t counts
                                ' it even if saving the copy then throws; that exception still
                                ' reaches the outer handler and stops the run.
                                cmdInsert.ExecuteNonQuery()
                                t = t + 1

                                ' Incidences 0, 10, 21 and 22 go to Aceptados; 1, 2 and 3, the
                                ' ones that set Rechazado, go to Rechazados.
                                If codigoIncidencia = 0 Or codigoIncidencia = 10 Or codigoIncidencia = 21 Or codigoIncidencia = 22 Then

                                    'Revisar si existe la carpeta.

                                    Dim mixmlDoc As New Xml.XmlDocument()
                                    mixmlDoc.XmlResolver = Nothing
                                    ' The file is reloaded and saved through XmlDocument rather
                                    ' than copied byte for byte, so the folder holds the
                                    ' re-serialized document; this method does not delete the
                                    ' source file.
                                    mixmlDoc.Load(miXML.FullName)
                                    ' The path is FacturasXML under AppPath(True), then
                                    ' year-month, then year-month-day, with numbers not
                                    ' zero-padded: for year Y, month 3 and day 7 the folder is
                                    ' FacturasXML\Y-3\Y-3-7\Aceptados.
                                    If Not Directory.Exists(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados") Then
                                        Directory.CreateDirectory(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados")

                                    End If
                                    mixmlDoc.Save(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados\" & miXML.Name)
                                    mixmlDoc = Nothing
                                    miXML = Nothing
                                    facturas = Nothing
                                    xml = Nothing
                                    reader = Nothing
                                Else
                                    Dim mixmlDoc As New Xml.XmlDocument()
                                    mixmlDoc.XmlResolver = Nothing
                                    mixmlDoc.Load(miXML.FullName)
                                    ' Same dated layout, ending in a Rechazados folder.
                                    If Not Directory.Exists(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados") Then
                                        Directory.CreateDirectory(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados")

                                    End If
                                    mixmlDoc.Save(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados\" & miXML.Name)
                                    mixmlDoc = Nothing
                                    miXML = Nothing
                                    facturas = Nothing
                                    xml = Nothing
                                    reader = Nothing
                                End If
                            Else
                                ' Duplicates are announced one by one, are neither inserted nor
                                ' counted in t, and their copy goes to a Repetidos folder under
                                ' the same dated layout.
                                MessageBox.Show("El fichero " & nombre.ToString & " ya está en la base de datos.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                'Revisar si existe la carpeta.

                                Dim mixmlDoc As New Xml.XmlDocument()
                                mixmlDoc.XmlResolver = Nothing
                                mixmlDoc.Load(miXML.FullName)
                                If Not Directory.Exists(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos") Then
                                    Directory.CreateDirectory(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos")

                                End If
                                mixmlDoc.Save(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos\" & miXML.Name)
                                mixmlDoc = Nothing
                                miXML = Nothing
                                facturas = Nothing
                                xml = Nothing
                                reader = Nothing
                            End If
                        End If
                        ' References are cleared at the end of every iteration, including the
                        ' unreadable-file path that skips every branch above.
                        miXML = Nothing
                        facturas = Nothing
                        xmlfile = Nothing
                        xml = Nothing
                        reader = Nothing
                    Next

                    ' Any count other than 1, including 0, uses the plural message.
                    If t <> 1 Then
                        MessageBox.Show("Importados " & t & " ficheros", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show("Importado " & t & " fichero", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If


                End If
            End If
            'Recargar el dtgrid.
            CargaGrid()
        Catch ex As Exception
            ' Any exception not caught inside the loop stops the remaining files and skips
            ' CargaGrid; only its message text is shown.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class
