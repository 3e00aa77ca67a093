' Imports a batch of invoice XML files into the FacturasXML table and sorts copies of them into
' dated folders by outcome. For each path in lbFicheros, the XML is read into a string and
' deserialized into a Facturacion2017.MensajeFacturacion. It is then checked for an existing row
' with the same company, invoice number and sender code. A new invoice gets a type, a customer
' code and an incidence code from lookups in EmpresasDistribuidoras, Comercializadoras and
' Abonados, and is inserted with its raw XML. Each file that deserializes is copied under
' AppPath(True)\FacturasXML into Aceptados, Rechazados or Repetidos. Everything runs on the shared
' connection db after conectar(), uses the form-level CodigoEmpresa, textoIncidencias and
' NumeroFacturasF1Existente, and finishes by calling CargaGrid.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports ClosedXML.Excel
Imports System.Xml

Partial Public Class FacturasXml2017
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks for confirmation, then processes every listed file in order and reports how many rows
    ''' were inserted and how many duplicates were counted. Errors in reading or deserializing one
    ''' file are handled per file. Any other exception ends the whole batch in the outer Catch, and
    ''' CargaGrid is then not called.
    ''' </summary>
    Private Sub ImportaSeleccion()
        Dim numFicheros As Integer
        Try

            ' Called before any SqlCommand below, because every command in this method runs on db.
            conectar()
            ' Reset on each run so the closing summary counts only this batch's duplicates.
            NumeroFacturasF1Existente = 0
            Dim i As Integer
            numFicheros = lbFicheros.Count
            ' With an empty list the method warns and leaves through Exit Sub, so CargaGrid is not
            ' reached in this case.
            If lbFicheros.Count = 0 Then
                MessageBox.Show("No hay ficheros en esta ruta", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            ' Declining the prompt skips the whole import but still falls through to CargaGrid.
            If MessageBox.Show("¿Desea importar " & lbFicheros.Count & " ficheros?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                ' The incidence catalogue is loaded once per batch. Each check below filters
                ' dvLista by Codigo and appends that row's Texto to textoIncidencias.
                Dim cmdLista As New SqlCommand("SELECT * FROM IncidenciasXMLFacturas", db)
                Dim adap As New SqlDataAdapter(cmdLista)
                Dim adapCMD As New SqlCommandBuilder(adap)
                Dim dtLista As New DataTable
                adap.Fill(dtLista)
                Dim dvLista As New DataView(dtLista)
                'bucle de insercion de cada fichero
                For y = 0 To lbFicheros.Count - 1
                    Dim srX As SqlTypes.SqlXml
                    Dim fileName As String
                    Dim cups As String
                    Dim fechaFactura As DateTime
                    Dim tipo As String
                    Dim codTipo As String
                    Dim estado As String
                    Dim fi As IO.FileInfo = New IO.FileInfo(lbFicheros(y).ToString)
                    Dim fechaAlta As Date
                    Dim Codigo As Integer
                    ' Becomes False when the file cannot be read or deserialized. Such a file is
                    ' then skipped entirely: no lookup, no insert, no copy, and it is not counted
                    ' in i.
                    Dim insertaBD As Boolean = True
                    ' textoIncidencias lives on the form, so it is cleared for each file to keep
                    ' one file's incidence texts out of the next file's row.
                    textoIncidencias = ""
                    Dim valorXML As String = Nothing
                    Dim objetoDeserializado As New Facturacion2017.MensajeFacturacion
                    Dim xmlutil As New XmlHelper
                    Try
                        ' The XmlTextReader is wrapped in SqlXml to get the whole document as a
                        ' string. That same string is deserialized and later stored in the
                        ' @fichero column. The Using block closes the file before parsing starts.
                        Using lectorXml As New System.Xml.XmlTextReader(fi.FullName)
                            srX = New SqlTypes.SqlXml(lectorXml)
                            valorXML = srX.Value
                        End Using
                        srX = Nothing

                        ' Any exception from reading the file or from this deserialization lands
                        ' in the Catch below, which marks the file as not importable.
                        objetoDeserializado = xmlutil.Deserialize(New XmlSerializer((New Facturacion2017.MensajeFacturacion).GetType), valorXML)


                    Catch ex As Exception
                        ' One message per bad file, after which the loop moves on to the next
                        ' file.
                        MessageBox.Show("El fichero " & fi.Name & " no es el tipo de fichero esperado.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        insertaBD = False
                    End Try
                    If insertaBD = True Then
                        Dim tipoFactura As New Facturacion2017.MotivoFacturacion
                        fileName = fi.Name
                        Dim NumeroFacturaNuevo As String
                        ' Only the first FacturaATR or OtrasFacturas element is read. When
                        ' FacturaATR is Nothing, OtrasFacturas is assumed to have at least one
                        ' element. NumeroFacturaNuevo holds CodigoFiscalFactura, which is stored and
                        ' compared as NumFactura.
                        If objetoDeserializado.Facturas.FacturaATR IsNot Nothing Then
                            NumeroFacturaNuevo = objetoDeserializado.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.CodigoFiscalFactura
                        Else
                            NumeroFacturaNuevo = objetoDeserializado.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.CodigoFiscalFactura
                        End If
                        ' CodEmisoraNuevo, NumeroFacturaNuevo and CodigoEmpresa together form the
                        ' key used to detect an invoice already in FacturasXML.
                        Dim CodEmisoraNuevo = objetoDeserializado.Cabecera.CodigoREEEmpresaEmisora
                        cups = objetoDeserializado.Cabecera.CUPS
                        Dim selectContratoFactura As New SqlCommand("Select * from FacturasXML where Empresa=@empresa and NumFactura = @numFac and codEmisora=@codEmisora", db)
                        selectContratoFactura.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = NumeroFacturaNuevo
                        selectContratoFactura.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = CodEmisoraNuevo
                        selectContratoFactura.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                        Dim dtContrato As String
                        ' ExecuteScalar returns Nothing when no row matches, and that is the only
                        ' case treated as a new invoice. Any match sends the file to the duplicate
                        ' branch.
                        dtContrato = selectContratoFactura.ExecuteScalar()
                        If dtContrato Is Nothing Then
                            If objetoDeserializado.Facturas.FacturaATR IsNot Nothing Then
                                ' Motive and invoice date come from the same first element that
                                ' supplied the invoice number.
                                tipoFactura = objetoDeserializado.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.MotivoFacturacion
                                fechaFactura = objetoDeserializado.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.FechaFactura
                            Else
                                tipoFactura = objetoDeserializado.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.MotivoFacturacion
                                fechaFactura = objetoDeserializado.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.FechaFactura
                            End If

                            ' The MotivoFacturacion enum is matched by its ToString name. For
                            ' example, Item05 gives tipo "Varios" and codTipo "Depósito de
                            ' Garantía". Item06 and Item11 both map to "Energia"/"Inspección". Any
                            ' other value gives "Sin tipo" and "00".
                            Select Case tipoFactura.ToString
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
                            ' Every new invoice starts as "Abierto". Only the sender, destination
                            ' and CUPS checks below change it to "Rechazado".
                            estado = "Abierto"
                            ' fechaAlta is the import day with no time part, distinct from
                            ' fechaFactura taken from the XML.
                            fechaAlta = Date.Now.Date
                            Dim cupsCod
                            ' Only the first 20 characters of the CUPS are used, as a LIKE prefix.
                            ' A 22-character CUPS therefore matches any stored CUPS that starts
                            ' with its first 20 characters.
                            If cups.Length > 20 Then
                                cupsCod = cups.Substring(0, 20)
                            Else
                                cupsCod = cups
                            End If
                            Dim selectAbonado As New SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Alta'", db)
                            selectAbonado.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                            selectAbonado.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cupsCod + "%"
                            ' ExecuteScalar returns Nothing when no customer is found, which
                            ' converts to 0. A 0 triggers a second search among customers with
                            ' condAbo 'Baja', newest FechaBaja first. If that also finds nothing,
                            ' codAbo stays 0 and 0 is inserted as codCliente.
                            Dim codAbo As Integer = selectAbonado.ExecuteScalar()
                            If codAbo = 0 Then
                                selectAbonado = New SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Baja' order by Abonados.FechaBaja desc ", db)
                                selectAbonado.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                selectAbonado.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cupsCod + "%"
                                codAbo = selectAbonado.ExecuteScalar()
                            End If
                            ' Codigo keeps the first incidence found, in the order 1 (sender), 2
                            ' (destination), 3 (CUPS), then 10, 21 or 22 (invoice type). Later
                            ' checks only append their text. For example, an unknown sender plus
                            ' an unknown CUPS stores Codigo 1, estado "Rechazado" and both texts,
                            ' each followed by ". ".
                            Codigo = 0
                            Dim cmdEmisora As SqlCommand
                            Dim codEmi As String

                            codEmi = ""
                            codEmi = objetoDeserializado.Cabecera.CodigoREEEmpresaEmisora
                            ' The sender code from the header must exist in EmpresasDistribuidoras
                            ' for this company. Otherwise incidence 1 is raised.
                            cmdEmisora = New SqlCommand("select empresa from EmpresasDistribuidoras where empresa=" & Datos.CodigoEmpresa & " and codigo=@codigo", db)
                            cmdEmisora.Parameters.Add("@codigo", SqlDbType.NVarChar).Value = codEmi


                            Dim ExisteEmisora = cmdEmisora.ExecuteScalar()
                            If ExisteEmisora Is Nothing Then
                                ' dvLista(0) is the first catalogue row left by the filter, so
                                ' IncidenciasXMLFacturas needs a row with each Codigo used here.
                                ' If one is missing, indexing throws and the outer Catch stops the
                                ' batch.
                                dvLista.RowFilter = "Codigo=1"
                                If Codigo = 0 Then
                                    Codigo = 1
                                    estado = "Rechazado"
                                End If
                                textoIncidencias += dvLista(0).Item("Texto") & ". "
                            End If
                            Dim codComer As String = ""
                            ' The destination code from the header is checked against
                            ' Comercializadoras for this company. A missing row raises incidence
                            ' 2.
                            codComer = objetoDeserializado.Cabecera.CodigoREEEmpresaDestino
                            Dim cmdComer As New SqlCommand("select empresa from Comercializadoras where empresa=" & Datos.CodigoEmpresa & " and codigo=@codigo", db)
                            cmdComer.Parameters.Add("@codigo", SqlDbType.NVarChar).Value = codComer
                            Dim ExisteComer = cmdComer.ExecuteScalar()
                            If ExisteComer Is Nothing Then
                                dvLista.RowFilter = "Codigo=2"
                                If Codigo = 0 Then
                                    Codigo = 2
                                    estado = "Rechazado"
                                End If
                                textoIncidencias += dvLista(0).Item("Texto") & ". "
                            End If
                            ' Buscar el CUPS
                            Dim cmdCups As New SqlCommand("select cups from abonados where empresa=" & Datos.CodigoEmpresa & " and cups like @cups", db)
                            ' Unlike the customer lookup, this CUPS check ignores condAbo, so a
                            ' customer in 'Baja' still counts as found. Only a CUPS absent from
                            ' Abonados raises incidence 3.
                            cmdCups.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cupsCod + "%"
                            Dim ExisteCUPS = cmdCups.ExecuteScalar()
                            If ExisteCUPS Is Nothing Then
                                dvLista.RowFilter = "Codigo=3"
                                If Codigo = 0 Then
                                    Codigo = 3
                                    estado = "Rechazado"
                                End If
                                textoIncidencias += dvLista(0).Item("Texto") & ". "
                            End If

                            ' The invoice type of the first FacturaATR is checked. A type other
                            ' than N, G or C raises incidence 10, G raises 21 and C raises 22,
                            ' while N adds nothing. None of these changes estado, and the file is
                            ' still treated as accepted.
                            If objetoDeserializado.Facturas.FacturaATR IsNot Nothing Then
                                If objetoDeserializado.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura <> Facturacion2017.TipoFactura.N And
                                    objetoDeserializado.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura <> Facturacion2017.TipoFactura.G And
                                    objetoDeserializado.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura <> Facturacion2017.TipoFactura.C Then
                                    dvLista.RowFilter = "Codigo=10"
                                    If Codigo = 0 Then
                                        Codigo = 10
                                    End If
                                    textoIncidencias += dvLista(0).Item("Texto") & ". "

                                Else
                                    If objetoDeserializado.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura = Facturacion2017.TipoFactura.G Then
                                        dvLista.RowFilter = "Codigo=21"
                                        If Codigo = 0 Then
                                            Codigo = 21
                                        End If
                                        textoIncidencias += dvLista(0).Item("Texto") & ". "
                                    ElseIf objetoDeserializado.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura = Facturacion2017.TipoFactura.C Then
                                        dvLista.RowFilter = "Codigo=22"
                                        If Codigo = 0 Then
                                            Codigo = 22
                                        End If
                                        textoIncidencias += dvLista(0).Item("Texto") & ". "
                                    End If
                                End If
                            Else
                                ' The same invoice-type rules are applied to the first
                                ' OtrasFacturas element when there is no FacturaATR.
                                If objetoDeserializado.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura <> Facturacion2017.TipoFactura.N And
                                     objetoDeserializado.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura <> Facturacion2017.TipoFactura.G And
                                     objetoDeserializado.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura <> Facturacion2017.TipoFactura.C Then
                                    dvLista.RowFilter = "Codigo=10"
                                    If Codigo = 0 Then
                                        Codigo = 10
                                    End If
                                    textoIncidencias += dvLista(0).Item("Texto") & ". "

                                Else
                                    If objetoDeserializado.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura = Facturacion2017.TipoFactura.G Then
                                        dvLista.RowFilter = "Codigo=21"
                                        If Codigo = 0 Then
                                            Codigo = 21
                                        End If
                                        textoIncidencias += dvLista(0).Item("Texto") & ". "
                                    ElseIf objetoDeserializado.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura = Facturacion2017.TipoFactura.C Then
                                        dvLista.RowFilter = "Codigo=22"
                                        If Codigo = 0 Then
                                            Codigo = 22
                                        End If
                                        textoIncidencias += dvLista(0).Item("Texto") & ". "
                                    End If
                                End If
                            End If

                            ' The INSERT has no column list, so the VALUES order must match the
                            ' column order of FacturasXML. The parameters themselves are bound by
                            ' name, so the order of the Add calls below does not matter.
                            Dim cmdInsert2 As New SqlCommand("INSERT into FacturasXML VALUES (@empresa, @nombre, @fecha, @tipo, @codTipo, @estado, @cups, @codCliente, @codEmisora, @numFac, @feChaFactura, @fichero, @codigoIncidencia, @textoIncidencia)", db)

                            cmdInsert2.Parameters.Add("@nombre", SqlDbType.NVarChar).Value = fileName.ToString
                            cmdInsert2.Parameters.Add("@fecha", SqlDbType.DateTime).Value = fechaAlta
                            cmdInsert2.Parameters.Add("@estado", SqlDbType.NVarChar).Value = estado
                            cmdInsert2.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = tipo
                            cmdInsert2.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = codTipo
                            cmdInsert2.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups
                            cmdInsert2.Parameters.Add("@codCliente", SqlDbType.Int).Value = codAbo
                            cmdInsert2.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = CodEmisoraNuevo
                            cmdInsert2.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = NumeroFacturaNuevo
                            cmdInsert2.Parameters.Add("@fechaFactura", SqlDbType.DateTime).Value = fechaFactura
                            ' The raw XML string read at the start of the iteration is stored
                            ' here, so the database row keeps the full original document.
                            cmdInsert2.Parameters.AddWithValue("@fichero", SqlDbType.Xml).Value = valorXML

                            cmdInsert2.Parameters.Add("@codigoIncidencia", SqlDbType.Int).Value = Codigo
                            cmdInsert2.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                            cmdInsert2.Parameters.Add("@textoIncidencia", SqlDbType.NVarChar).Value = textoIncidencias
                            cmdInsert2.ExecuteNonQuery()
                            ' i counts only inserted rows. Duplicates and files that failed to
                            ' deserialize do not increase it.
                            i += 1
                            ' Codes 0, 10, 21 and 22 count as accepted, while 1, 2 and 3 count as
                            ' rejected. This matches the cases where estado was set to
                            ' "Rechazado".
                            If Codigo = 0 Or Codigo = 10 Or Codigo = 21 Or Codigo = 22 Then
                                Dim cmdCheck As New XmlDocument
                                ' The file is loaded again from disk and saved as a copy. The
                                ' source file in the import folder is not moved or deleted here.
                                cmdCheck.Load(fi.FullName)

                                ' The target path is
                                ' FacturasXML\year-month\year-month-day\Aceptados under
                                ' AppPath(True). Month and day are not zero-padded, so month 3,
                                ' day 5 gives "-3" and "-3-5". CreateDirectory also creates any
                                ' missing parent folders.
                                If Not Directory.Exists(AppPath(True) & "FacturasXML\" & DateTime.Now.Year & "-" & DateTime.Now.Month & "\" & DateTime.Now.Year & "-" & DateTime.Now.Month & "-" & DateTime.Now.Day & "\Aceptados") Then
                                    System.IO.Directory.CreateDirectory(AppPath(True) & "FacturasXML\" & DateTime.Now.Year & "-" & DateTime.Now.Month & "\" & DateTime.Now.Year & "-" & DateTime.Now.Month & "-" & DateTime.Now.Day & "\Aceptados")
                                End If
                                cmdCheck.Save(AppPath(True) & "FacturasXML\" & DateTime.Now.Year & "-" & DateTime.Now.Month & "\" & DateTime.Now.Year & "-" & DateTime.Now.Month & "-" & DateTime.Now.Day & "\Aceptados\" & fi.Name)
                                cmdCheck = Nothing
                                fi = Nothing
                                objetoDeserializado = Nothing
                                valorXML = Nothing
                                xmlutil = Nothing
                            Else
                                Dim cmdCheck As New XmlDocument
                                cmdCheck.Load(fi.FullName)

                                ' Rejected files follow the same dated layout, ending in a
                                ' Rechazados folder.
                                If Not Directory.Exists(AppPath(True) & "FacturasXML\" & DateTime.Now.Year & "-" & DateTime.Now.Month & "\" & DateTime.Now.Year & "-" & DateTime.Now.Month & "-" & DateTime.Now.Day & "\Rechazados") Then
                                    System.IO.Directory.CreateDirectory(AppPath(True) & "FacturasXML\" & DateTime.Now.Year & "-" & DateTime.Now.Month & "\" & DateTime.Now.Year & "-" & DateTime.Now.Month & "-" & DateTime.Now.Day & "\Rechazados")
                                End If
                                cmdCheck.Save(AppPath(True) & "FacturasXML\" & DateTime.Now.Year & "-" & DateTime.Now.Month & "\" & DateTime.Now.Year & "-" & DateTime.Now.Month & "-" & DateTime.Now.Day & "\Rechazados\" & fi.Name)
                                cmdCheck = Nothing
                                fi = Nothing
                                objetoDeserializado = Nothing
                                valorXML = Nothing
                                xmlutil = Nothing

                            End If

                        Else

                            ' When MensajeGlobalFacturaF1Existente() returns True, duplicates are
                            ' only counted, for one summary message after the loop. Otherwise each
                            ' duplicate file gets its own message.
                            If MensajeGlobalFacturaF1Existente() Then
                                NumeroFacturasF1Existente += 1
                            Else
                                MessageBox.Show("El fichero " & fileName.ToString & " ya está en la base de datos.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            End If


                            ' A duplicate still gets a copy, in the dated Repetidos folder, but no
                            ' row is inserted and i is not incremented.
                            Dim cmdCheck As New XmlDocument
                            cmdCheck.Load(fi.FullName)

                            If Not Directory.Exists(AppPath(True) & "FacturasXML\" & DateTime.Now.Year & "-" & DateTime.Now.Month & "\" & DateTime.Now.Year & "-" & DateTime.Now.Month & "-" & DateTime.Now.Day & "\Repetidos") Then
                                System.IO.Directory.CreateDirectory(AppPath(True) & "FacturasXML\" & DateTime.Now.Year & "-" & DateTime.Now.Month & "\" & DateTime.Now.Year & "-" & DateTime.Now.Month & "-" & DateTime.Now.Day & "\Repetidos")
                            End If
                            cmdCheck.Save(AppPath(True) & "FacturasXML\" & DateTime.Now.Year & "-" & DateTime.Now.Month & "\" & DateTime.Now.Year & "-" & DateTime.Now.Month & "-" & DateTime.Now.Day & "\Repetidos\" & fi.Name)
                            cmdCheck = Nothing
                            fi = Nothing
                            objetoDeserializado = Nothing
                            valorXML = Nothing
                            xmlutil = Nothing
                        End If
                    End If

                    ' References are cleared at the end of every iteration, whichever branch ran.
                    fi = Nothing
                    objetoDeserializado = Nothing
                    srX = Nothing
                    valorXML = Nothing
                    xmlutil = Nothing

                Next
                ' The wording switches between singular and plural on i. Zero inserted rows shows
                ' "Importados 0 ficheros".
                If i = 1 Then
                    MessageBox.Show("Importado " & i & " fichero", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("Importados " & i & " ficheros", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                ' Shown only when duplicates were counted silently in the loop, that is, when the
                ' global-message mode was on and at least one duplicate was found.
                If NumeroFacturasF1Existente <> 0 Then
                    MessageBox.Show(NumeroFacturasF1Existente.ToString & " facturas ya estaban en la base de datos.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                End If
            End If


            ' Reloads the grid after a completed import or a declined prompt, so newly inserted
            ' rows become visible.
            CargaGrid()
        Catch ex As Exception
            ' Any exception that reaches this point stops the remaining files. There is no
            ' transaction, so rows inserted and copies saved for earlier files remain.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class
