' Imports every top-level .xml file in carpetaXML as an invoice record, after asking the user to
' confirm the file count. Each file is read into a string, deserialized into a
' FacturacionTD.MensajeFacturacion and checked for an existing FacturasXML row with the same
' company, invoice number and issuer code. A new invoice is given a type and subtype, linked to a
' subscriber by its CUPS and checked against the distributor, retailer and subscriber tables, and
' then inserted with an incidence code and text. Every processed file is then copied into a dated
' Aceptados, Rechazados or Repetidos folder. Form-level state (db, CodigoEmpresa,
' textoIncidencias, numImportados, erroresImportacion, NumeroFacturasF1Existente) is shared with
' the rest of the form, and CargaGrid refreshes the grid at the end.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports SybeVio
Imports IxveVex.FacturacionATR

Partial Public Class FacturasXmlTD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole import in one pass. erroresImportacion ends True if any file could not be
    ''' parsed, the user declined, or an exception stopped the run. numImportados is only
    ''' incremented here and never reset, so it keeps counting across calls.
    ''' </summary>
    Private Sub ImportaDefecto()

        Try
            ' Both flags are reset at the start of each run, so the "already in the database"
            ' summary and the error flag describe only this run.
            NumeroFacturasF1Existente = 0
            erroresImportacion = False
            ' Datos.conectar runs before any command in this method uses db.
            Datos.conectar()

            ' The ListBox is used only as a list of paths. It is never shown. The search covers
            ' only the top level of carpetaXML and only names matching *.xml.
            Dim ficheros As ListBox
            ficheros = New ListBox
            ficheros.Items.Clear()
            For Each foundFile As String In My.Computer.FileSystem.GetFiles(carpetaXML, FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                ficheros.Items.Add(foundFile)
            Next
            Dim NumDesdeXML As Integer
            NumDesdeXML = ficheros.Items.Count

            ' With no files, the grid is still reloaded and a warning is shown. The method then
            ' returns before the confirmation dialog, and erroresImportacion stays False.
            If ficheros.Items.Count = 0 Then
                CargaGrid()
                MessageBox.Show("No hay ficheros en esta ruta", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            ' If the user answers No, nothing is imported and the run counts as an error.
            If MessageBox.Show("¿Desea importar " & ficheros.Items.Count & " ficheros?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then


                'Cargamos datatable de incidencias
                Dim strSqlI As String = "SELECT * FROM IncidenciasXMLFacturas"
                ' The incidence catalogue is read once per run. Each validation below filters it
                ' by Codigo and reads Texto from the first matching row.
                Dim CommandI As New SqlClient.SqlCommand(strSqlI, db)
                Dim Adaptador2 As New SqlClient.SqlDataAdapter(CommandI)
                Dim Tabla2 As DataTable
                Dim SqlCIn As New SqlClient.SqlCommandBuilder(Adaptador2)
                Tabla2 = New Data.DataTable
                Adaptador2.Fill(Tabla2)
                Dim vista2 As DataView
                ' Each check sets vista2.RowFilter again before reading vista2(0). If a code has
                ' no row in IncidenciasXMLFacturas, the indexer throws, and the outer handler
                ' stops the whole batch.
                vista2 = New DataView(Tabla2)
                For i As Integer = 0 To ficheros.Items.Count - 1
                    Dim file As New FileInfo(ficheros.Items.Item(i).ToString)
                    Dim ficheroXml As SqlTypes.SqlXml
                    Dim Nombre As String
                    Dim Fec As Date
                    Dim Tipo As String
                    Dim SubTipo As String
                    Dim Estado As String
                    Dim ImportarFichero As Boolean = True
                    ' The incidence text is per file. Each failed check appends its catalogue text
                    ' followed by ". ".
                    textoIncidencias = ""
                    Dim lector As New XmlTextReader(file.FullName)
                    ' With no resolver, external DTDs and entities referenced by the file are not
                    ' fetched while it is read.
                    lector.XmlResolver = Nothing
                    Dim xmlFichero As String = Nothing

                    Dim xmlSerializado = New FacturacionTD.MensajeFacturacion
                    Dim helper = New XmlHelper
                    Try
                        Try
                            ' SqlXml reads the whole document through the reader. Its Value string
                            ' is used both for deserialization and as the @fichero value stored in
                            ' the database.
                            ficheroXml = New SqlTypes.SqlXml(lector)
                            xmlFichero = ficheroXml.Value
                        Finally
                            ' Closing in Finally releases the file even when reading fails. The
                            ' same file is opened again later by XmlDocument.Load.
                            lector.Close()
                        End Try
                        ficheroXml = Nothing
                        ' A file that is not well-formed XML or fails to deserialize is reported and
                        ' skipped. It gets no database row and no copy in any folder.
                        xmlSerializado = helper.Deserialize(New XmlSerializer(New FacturacionTD.MensajeFacturacion().GetType), xmlFichero)
                    Catch ex As Exception
                        MessageBox.Show("El fichero " & file.Name & " no es el tipo de fichero esperado.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        ImportarFichero = False
                        erroresImportacion = True
                    End Try

                    If ImportarFichero = True Then 'Si es el fichero correcto
                        'Controlamos que no es el mismo fichero
                        Dim MotivoFacturacionF1 As FacturacionTD.MotivoFacturacion
                        MotivoFacturacionF1 = New FacturacionTD.MotivoFacturacion
                        Nombre = file.Name
                        Dim CUPS As String
                        Dim FechaFactura As Date
                        Dim NumFactura As String
                        ' Only the first invoice element is used. FacturaATR is tried first, and
                        ' OtrasFacturas is read only when FacturaATR is Nothing. If both are
                        ' Nothing, the exception reaches the outer handler and ends the batch.
                        If xmlSerializado.Facturas.FacturaATR IsNot Nothing Then
                            NumFactura = xmlSerializado.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.CodigoFiscalFactura
                        Else
                            NumFactura = xmlSerializado.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.CodigoFiscalFactura
                        End If

                        Dim codEmisora As String = xmlSerializado.Cabecera.CodigoREEEmpresaEmisora
                        CUPS = xmlSerializado.Cabecera.CUPS
                        'Controlo que la facturación no esté ya en la BBDD
                        Dim Comprobar As String
                        ' A file counts as a duplicate when a row exists with the same company,
                        ' invoice number and issuer code. The file name plays no part in this
                        ' check. ExecuteScalar returns Nothing when no row matches.
                        Dim CommandoF1 As New SqlClient.SqlCommand("Select * from FacturasXML where Empresa=@empresa and NumFactura = @numFac and codEmisora=@codEmisora", db)

                        CommandoF1.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = NumFactura
                        CommandoF1.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = codEmisora
                        CommandoF1.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                        Comprobar = CommandoF1.ExecuteScalar

                        If Comprobar Is Nothing Then
                            'Controlamos el tipo de factura
                            Dim EsOtros As Boolean
                            ' The branch is chosen the same way as for NumFactura, so reason, date
                            ' and number all come from the same invoice element.
                            If xmlSerializado.Facturas.FacturaATR IsNot Nothing Then
                                EsOtros = False
                                MotivoFacturacionF1 = xmlSerializado.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.MotivoFacturacion
                                FechaFactura = xmlSerializado.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.FechaFactura
                            Else
                                EsOtros = True
                                MotivoFacturacionF1 = xmlSerializado.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.MotivoFacturacion
                                FechaFactura = xmlSerializado.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.FechaFactura
                            End If

                            ' The enum member name is compared as text. For example, a reason
                            ' serialized as member Item04 gives Tipo "Varios" and SubTipo
                            ' "Derechos de Contratación". Any name not listed falls to "Sin tipo"
                            ' with SubTipo "00".
                            Select Case MotivoFacturacionF1.ToString
                                Case "Item01"
                                    Tipo = "Energia"
                                    SubTipo = "Normal"
                                Case "Item02"
                                    Tipo = "Energia"
                                    SubTipo = "Modificación de Contrato"
                                Case "Item03"
                                    Tipo = "Energia"
                                    SubTipo = "Baja de Contrato"
                                Case "Item04"
                                    Tipo = "Varios"
                                    SubTipo = "Derechos de Contratación"
                                Case "Item05"
                                    Tipo = "Varios"
                                    SubTipo = "Depósito de Garantía"
                                Case "Item06"
                                    Tipo = "Energia"
                                    SubTipo = "Inspección"
                                Case "Item07"
                                    Tipo = "Varios"
                                    SubTipo = "Atenciones(verificaciones)"
                                Case "Item08"
                                    Tipo = "Varios"
                                    SubTipo = "Indemnización"
                                Case "Item09"
                                    Tipo = "Varios"
                                    SubTipo = "Intereses de demora"
                                Case "Item10"
                                    Tipo = "Varios"
                                    SubTipo = "Servicios"
                                Case "Item11"
                                    Tipo = "Energia"
                                    SubTipo = "Inspección"
                                Case Else
                                    Tipo = "Sin tipo"
                                    SubTipo = "00"
                            End Select
                            ' Every new invoice starts as "Abierto". Only the distributor,
                            ' retailer and subscriber checks below can change it to "Rechazado".
                            ' Fec is today's date with the time removed.
                            Estado = "Abierto"
                            Fec = Date.Now.Date

                            Dim CUPS_Cliente As Object
                            ' Subscribers are matched on a 20-character prefix. A 22-character
                            ' CUPS is cut to its first 20 characters and searched as LIKE prefix +
                            ' "%". A CUPS of 20 characters or fewer is used whole. The full value
                            ' is still what gets stored in @cups.
                            If CUPS.Length > 20 Then
                                CUPS_Cliente = CUPS.Substring(0, 20)
                            Else
                                CUPS_Cliente = CUPS
                            End If


                            Dim Command1 As SqlClient.SqlCommand
                            Dim codAbo As Integer
                            ' When ProrratearLecturasCambioTitular returns 1, only active
                            ' subscribers whose ApliMax is 'P' are tried first. Otherwise, any
                            ' active subscriber whose ApliMax is not 'T' is tried (a null ApliMax
                            ' counts as '').
                            If ProrratearLecturasCambioTitular() = 1 Then
                                Command1 = New SqlClient.SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Alta' and isnull(Abonados.ApliMax,'')='P'", db)
                            Else
                                Command1 = New SqlClient.SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Alta' and isnull(Abonados.ApliMax,'')<>'T' ", db)
                            End If

                            Command1.Parameters.Add("@cups", SqlDbType.NVarChar).Value = CUPS_Cliente + "%"
                            Command1.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa

                            ' When no row is found, ExecuteScalar returns Nothing. Assigned to an
                            ' Integer, that becomes 0, and the fallbacks below test for 0.
                            codAbo = Command1.ExecuteScalar

                            ' This fallback applies only in the ApliMax 'P' mode. It takes any
                            ' active subscriber, preferring the one with the latest FechaBaja.
                            If codAbo = 0 And ProrratearLecturasCambioTitular() = 1 Then
                                Command1 = New SqlClient.SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Alta' order by Abonados.FechaBaja desc", db)
                                Command1.Parameters.Add("@cups", SqlDbType.NVarChar).Value = CUPS_Cliente + "%"
                                Command1.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                codAbo = Command1.ExecuteScalar
                            End If
                            ' As a last resort, the most recently deregistered subscriber is used.
                            ' If none is found, codAbo stays 0 and is stored as the client code.
                            If codAbo = 0 Then
                                Command1 = New SqlClient.SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Baja'  order by Abonados.FechaBaja desc", db)
                                Command1.Parameters.Add("@cups", SqlDbType.NVarChar).Value = CUPS_Cliente + "%"
                                Command1.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                codAbo = Command1.ExecuteScalar
                            End If

                            ' CodError keeps the code of the first failed check, in this order: 1
                            ' distributor, 2 retailer, 3 subscriber, then the invoice-type codes.
                            ' Every failure still adds its text. For example, if both the
                            ' distributor and the retailer are unknown, CodError is 1 and both
                            ' texts are appended.
                            Dim CodError As Integer
                            CodError = 0
                            'comprobar si la empresa distribuidora está
                            Dim DatoEmpresa As String = ""
                            DatoEmpresa = xmlSerializado.Cabecera.CodigoREEEmpresaEmisora
                            Dim Command As New SqlClient.SqlCommand("select empresa from EmpresasDistribuidoras where empresa=@empresa and codigo=@codigo", db)
                            Command.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                            Command.Parameters.Add("@codigo", SqlDbType.NVarChar).Value = DatoEmpresa
                            Dim DatoEnco As Object
                            DatoEnco = Command.ExecuteScalar
                            ' Code 1 is set when the issuer code is not listed in
                            ' EmpresasDistribuidoras for this company.
                            If DatoEnco Is Nothing Then 'No existe Empresa Distribuidora
                                vista2.RowFilter = "Codigo=" & 1
                                If CodError = 0 Then
                                    CodError = 1
                                    Estado = "Rechazado"
                                End If
                                textoIncidencias += vista2(0).Item("Texto") & ". "
                            End If

                            DatoEmpresa = ""
                            DatoEmpresa = xmlSerializado.Cabecera.CodigoREEEmpresaDestino
                            Command = New SqlClient.SqlCommand("select empresa from Comercializadoras where empresa=@empresa and codigo=@codigo", db)
                            Command.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                            Command.Parameters.Add("@codigo", SqlDbType.NVarChar).Value = DatoEmpresa
                            Dim DatoComer As Object
                            DatoComer = Command.ExecuteScalar
                            ' Code 2 is set when the destination code is not listed in
                            ' Comercializadoras for this company.
                            If DatoComer Is Nothing Then 'No existe Empresa Comercializadora
                                vista2.RowFilter = "Codigo=" & 2
                                If CodError = 0 Then
                                    CodError = 2
                                    Estado = "Rechazado"
                                End If
                                textoIncidencias += vista2(0).Item("Texto") & ". "
                            End If

                            'Compruebo que el CUPS está relacionado con un abonado
                            Command = New SqlClient.SqlCommand("select cups from abonados where empresa=@empresa and cups like @cups", db)
                            Command.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                            Command.Parameters.Add("@cups", SqlDbType.VarChar).Value = CUPS_Cliente & "%"

                            Dim ContratoExiste As Object
                            ContratoExiste = Command.ExecuteScalar
                            If ContratoExiste Is Nothing Then
                                vista2.RowFilter = "Codigo=" & 3
                                If CodError = 0 Then
                                    CodError = 3
                                    Estado = "Rechazado"
                                End If
                                textoIncidencias += vista2(0).Item("Texto") & ". "
                            End If

                            ' The invoice-type checks never change Estado. An invoice flagged only
                            ' with 10, 21 or 22 stays "Abierto". Type N adds no incidence, any
                            ' type other than N, G or C gives code 10, and G and C give codes 21
                            ' and 22.
                            If xmlSerializado.Facturas.FacturaATR IsNot Nothing Then
                                If (xmlSerializado.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura <> FacturacionTD.TipoFactura.N And xmlSerializado.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura <> FacturacionTD.TipoFactura.G And xmlSerializado.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura <> FacturacionTD.TipoFactura.C) Then
                                    vista2.RowFilter = "Codigo=" & 10
                                    If CodError = 0 Then
                                        CodError = 10
                                    End If
                                    textoIncidencias += vista2(0).Item("Texto") & ". "
                                Else
                                    'Cambio 23/02/2017
                                    If xmlSerializado.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura = FacturacionTD.TipoFactura.G Then
                                        vista2.RowFilter = "Codigo=" & 21
                                        If CodError = 0 Then
                                            CodError = 21
                                        End If
                                        textoIncidencias += vista2(0).Item("Texto") & ". "
                                    ElseIf xmlSerializado.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura = FacturacionTD.TipoFactura.C Then
                                        vista2.RowFilter = "Codigo=" & 22
                                        If CodError = 0 Then
                                            CodError = 22
                                        End If
                                        textoIncidencias += vista2(0).Item("Texto") & ". "
                                    End If
                                    '---Fin Cambio
                                End If
                            Else
                                If (xmlSerializado.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura <> FacturacionTD.TipoFactura.N And xmlSerializado.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura <> FacturacionTD.TipoFactura.G And xmlSerializado.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura <> FacturacionTD.TipoFactura.C) Then
                                    vista2.RowFilter = "Codigo=" & 10
                                    If CodError = 0 Then
                                        CodError = 10
                                    End If
                                    textoIncidencias += vista2(0).Item("Texto") & ". "
                                Else
                                    'Cambio 23/02/2017
                                    If xmlSerializado.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura = FacturacionTD.TipoFactura.G Then
                                        vista2.RowFilter = "Codigo=" & 21
                                        If CodError = 0 Then
                                            CodError = 21
                                        End If
                                        textoIncidencias += vista2(0).Item("Texto") & ". "
                                    ElseIf xmlSerializado.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura = FacturacionTD.TipoFactura.C Then
                                        vista2.RowFilter = "Codigo=" & 22
                                        If CodError = 0 Then
                                            CodError = 22
                                        End If
                                        textoIncidencias += vista2(0).Item("Texto") & ". "
                                    End If
                                    '---Fin Cambio
                                End If
                            End If

                            ' The INSERT has no column list, so the column order of FacturasXML
                            ' must match this VALUES order. Parameters are bound by name, so the
                            ' order of the Add calls below does not matter.
                            Dim CommandF1 As New SqlClient.SqlCommand("INSERT into FacturasXML VALUES (@empresa, @nombre, @fecha, @tipo, @codTipo, @estado, @cups, @codCliente, @codEmisora, @numFac, @feChaFactura, @fichero, @codigoIncidencia, @textoIncidencia,@Retardo)", db)
                            CommandF1.Parameters.Add("@nombre", SqlDbType.NVarChar).Value = Nombre.ToString
                            CommandF1.Parameters.Add("@fecha", SqlDbType.DateTime).Value = Fec
                            CommandF1.Parameters.Add("@estado", SqlDbType.NVarChar).Value = Estado
                            CommandF1.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = Tipo
                            CommandF1.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = SubTipo
                            CommandF1.Parameters.Add("@cups", SqlDbType.NVarChar).Value = CUPS
                            CommandF1.Parameters.Add("@codCliente", SqlDbType.Int).Value = codAbo
                            CommandF1.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = codEmisora
                            CommandF1.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = NumFactura
                            CommandF1.Parameters.Add("@fechaFactura", SqlDbType.DateTime).Value = FechaFactura
                            ' The XML text read from the file is stored as-is in @fichero.
                            CommandF1.Parameters.AddWithValue("@fichero", SqlDbType.Xml).Value = xmlFichero
                            CommandF1.Parameters.Add("@codigoIncidencia", SqlDbType.Int).Value = CodError
                            CommandF1.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                            CommandF1.Parameters.Add("@textoIncidencia", SqlDbType.NVarChar).Value = textoIncidencias
                            ' @Retardo is added exactly once: "S" inside the loop when a matching
                            ' concept is found, or "N" afterwards. The Exit For keeps it from
                            ' being added a second time.
                            Dim Retardo As Boolean = False
                            Try
                                ' Only FacturaATR concepts are scanned. For an OtrasFacturas
                                ' invoice, or when the concept list is Nothing, the exception is
                                ' swallowed here, Retardo stays False and "N" is stored.
                                For Each concepto In xmlSerializado.Facturas.FacturaATR(0).ConceptoRepercutible

                                    Try
                                        Dim conceptoTipo = concepto.ConceptoRepercutible
                                        Dim codigoConcepto As String = conceptoTipo.ToString
                                        ' The enum name loses its "Item" prefix before comparison.
                                        ' For example, Item86 becomes "86" and marks late-payment
                                        ' interest.
                                        codigoConcepto = Replace(codigoConcepto, "Item", "")
                                        If codigoConcepto = "86" Or codigoConcepto = "87" Then 'Intereses de demora
                                            Retardo = True
                                            CommandF1.Parameters.Add("@Retardo", SqlDbType.NVarChar).Value = "S"
                                            Exit For
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Next

                            Catch ex As Exception

                            End Try
                            If Retardo = False Then
                                CommandF1.Parameters.Add("@Retardo", SqlDbType.NVarChar).Value = "N"
                            End If
                            ' The row is inserted for rejected invoices too. Only the folder the
                            ' file is copied to differs.
                            CommandF1.ExecuteNonQuery()

                            ' numImportados counts every inserted row, whether accepted or
                            ' rejected. Duplicates and unreadable files are not counted.
                            numImportados += 1
                            ' Codes 0, 10, 21 and 22 are the ones that leave Estado "Abierto". The
                            ' file goes to Aceptados even when it carries a type incidence.
                            If CodError = 0 Or CodError = 10 Or CodError = 21 Or CodError = 22 Then
                                Dim xmlDoc As New XmlDocument
                                xmlDoc.XmlResolver = Nothing
                                ' The file is loaded again from disk and saved through
                                ' XmlDocument, so the copy is rewritten by the serializer rather
                                ' than copied byte for byte. This method never removes the file
                                ' from carpetaXML.
                                xmlDoc.Load(file.FullName)
                                ' The folder path is built as AppPath(True) +
                                ' FacturasXML\year-month\year-month-day\Aceptados. Month and day
                                ' are not zero-padded, so the fifth day of the third month gives
                                ' "-3" and "-3-5". The folder is created on first use.
                                If Not Directory.Exists(Datos.AppPath(True) + "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados") Then Directory.CreateDirectory(Datos.AppPath(True) + "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados")
                                xmlDoc.Save(Datos.AppPath(True) + "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados\" & file.Name)
                                xmlDoc = Nothing
                                file = Nothing

                                xmlSerializado = Nothing
                                xmlFichero = Nothing
                                helper = Nothing
                            Else
                                ' Codes 1, 2 and 3 lead here. These are the ones that set Estado
                                ' to "Rechazado".
                                Dim xmlDoc1 As New XmlDocument
                                xmlDoc1.XmlResolver = Nothing
                                xmlDoc1.Load(file.FullName)
                                If Not Directory.Exists(Datos.AppPath(True) + "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados") Then Directory.CreateDirectory(Datos.AppPath(True) + "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados")
                                xmlDoc1.Save(Datos.AppPath(True) + "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados\" & file.Name)
                                xmlDoc1 = Nothing
                                file = Nothing

                                xmlSerializado = Nothing
                                xmlFichero = Nothing
                                helper = Nothing
                            End If
                        Else
                            ' When MensajeGlobalFacturaF1Existente is true, duplicates are only
                            ' counted and reported once at the end. Otherwise, each duplicate gets
                            ' its own message.
                            If MensajeGlobalFacturaF1Existente() Then
                                NumeroFacturasF1Existente += 1

                            Else
                                MessageBox.Show("El fichero " & Nombre.ToString & " ya está en la base de datos.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            End If
                            ' A duplicate adds no database row. Its file is still copied, into the
                            ' Repetidos folder of today's date, built the same way as Aceptados.
                            Dim xmlDoc2 As New XmlDocument
                            xmlDoc2.XmlResolver = Nothing
                            xmlDoc2.Load(file.FullName)
                            If Not Directory.Exists(Datos.AppPath(True) + "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos") Then Directory.CreateDirectory(Datos.AppPath(True) + "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos")
                            xmlDoc2.Save(Datos.AppPath(True) + "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos\" & file.Name)
                            xmlDoc2 = Nothing
                            file = Nothing

                            xmlSerializado = Nothing
                            xmlFichero = Nothing
                            helper = Nothing
                        End If
                    End If
                    ' The per-file references are cleared on every path, including files skipped
                    ' as unreadable.
                    file = Nothing

                    xmlSerializado = Nothing
                    ficheroXml = Nothing
                    xmlFichero = Nothing
                    helper = Nothing
                Next
            Else
                ' Declining the confirmation is recorded as an import error.
                erroresImportacion = True
            End If
            ficheros.Items.Clear()
            ficheros = Nothing
            ' This summary appears only in counting mode, and only when at least one duplicate was
            ' found.
            If NumeroFacturasF1Existente <> 0 Then
                MessageBox.Show(NumeroFacturasF1Existente.ToString & " facturas ya estaban en la base de datos.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
            ' The grid is reloaded after a normal run. When the outer handler catches an
            ' exception, the method ends without reloading it.
            CargaGrid()
        Catch ex As Exception
            ' Any exception not handled inside the loop ends the whole run. This includes database
            ' errors, a missing incidence code and folder or save failures. Rows already inserted
            ' and files already copied for earlier files remain.
            MessageBox.Show(ex.Message, "Welnerio")
            erroresImportacion = True
        End Try
    End Sub

End Class
