' Imports every top-level XML invoice file from carpetaXML into the FacturasXML table and files a
' copy of each one under a dated folder by its outcome. ImportaDefecto lists the files and asks
' for confirmation, then reads and deserializes each file into a MensajeFacturacion. It skips
' invoices already stored and otherwise works out the type, the customer and any incidence code
' before inserting the row. It shares state with the rest of the form through db, CodigoEmpresa,
' textoIncidencias, numImportados, NumeroFacturasF1Existente and erroresImportacion, and it ends
' by calling CargaGrid so the grid shows the new rows.
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Windows.Forms
Imports System.Linq

Imports IxveVex.FacturacionV3
Imports C1.Win.C1TrueDBGrid
Imports System.Drawing.Printing
Imports WinSCP


Imports System.IO
Imports Newtonsoft.Json



Partial Public Class FacturasXmlV3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole import in one pass; erroresImportacion ends True if the user declines, if any
    ''' file fails to parse or if any exception escapes, and rows inserted before an exception stay
    ''' in the table.
    ''' </summary>
    Private Sub ImportaDefecto()
        Try
            ' Both flags are reset first because they are form fields that may still hold values
            ' from an earlier run.
            NumeroFacturasF1Existente = 0
            erroresImportacion = False

            ' Datos.conectar runs before anything else because every command below uses db.
            Datos.conectar()

            ' The ListBox only collects the file paths; it is never shown.
            Dim listado As New ListBox
            listado.Items.Clear()


            ' Only *.xml files directly in carpetaXML are picked up; subfolders are ignored.
            For Each foundFile As String In My.Computer.FileSystem.GetFiles(carpetaXML, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                listado.Items.Add(foundFile)
            Next

            Dim numero As Integer = listado.Items.Count

            ' When there are no files the grid is still refreshed before the warning, and the
            ' flags keep their reset values.
            If listado.Items.Count = 0 Then
                CargaGrid()
                MessageBox.Show("No hay ficheros en esta ruta", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            If MessageBox.Show("¿Desea importar " & CStr(listado.Items.Count) & " ficheros?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                ' The incidence catalogue is read once; the DataView over it is later filtered by
                ' Codigo to fetch the Texto for each incidence found.
                Dim FacturaD As New SqlCommand("SELECT * FROM IncidenciasXMLFacturas", db)
                Dim da As New SqlDataAdapter(FacturaD)

                Dim cb As New SqlCommandBuilder(da)

                Dim dtFacturas As New DataTable
                da.Fill(dtFacturas)

                Dim bsFacturas As New DataView(dtFacturas)


                ' Each iteration handles one file from start to end. A failure inside the XML read
                ' is caught per file, but any other exception jumps to the outer Catch and stops
                ' the remaining files.
                For i As Integer = 0 To listado.Items.Count - 1
                    Dim anyadido As Boolean = True
                    ' textoIncidencias is a shared field, so it is cleared per file to keep one
                    ' invoice's incidence texts out of the next.
                    textoIncidencias = ""
                    Dim sqlXml As SqlTypes.SqlXml
                    Dim fichero As New System.IO.FileInfo(listado.Items(i).ToString)

                    Dim lector As New XmlTextReader(fichero.FullName)
                    ' With no resolver the reader does not fetch external DTDs or entities named
                    ' in the file.
                    lector.XmlResolver = Nothing
                    Dim strXml As String = Nothing

                    Dim Mensaje As New MensajeFacturacion
                    Dim x As New XmlHelper
                    Try
                        ' A file that is not well-formed XML or does not deserialize is reported
                        ' and skipped. It gets no row, is not copied to any folder, and sets
                        ' erroresImportacion while the loop continues.
                        Try
                            ' SqlXml consumes the reader and Value returns the document as a
                            ' string; that same string is later stored in the @fichero column.
                            sqlXml = New SqlTypes.SqlXml(lector)
                            strXml = sqlXml.Value
                        Finally
                            ' The Finally closes the file handle even when the XML is malformed,
                            ' so the file is not left locked.
                            lector.Close()
                        End Try
                        sqlXml = Nothing
                        ' The string is deserialized into the message object; a schema mismatch
                        ' lands in the Catch below just like malformed XML does.
                        Mensaje = x.Deserialize(New XmlSerializer(New MensajeFacturacion().GetType()), strXml)
                    Catch ex As Exception
                        MessageBox.Show("El fichero " & fichero.Name & " no es el tipo de fichero esperado.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        anyadido = False
                        erroresImportacion = True
                    End Try
                    If anyadido = True Then
                        Dim MotivoFact As New MotivoFacturacion
                        Dim nombre As String = fichero.Name
                        Dim NumFac, CodigoEmisora, cups As String
                        Dim CodClienteFactura As Integer

                        Dim tipo, codTipo, estado As String
                        Dim fecha As Date
                        Dim fechaFactura As Date

                        ' Only the first invoice of the message is read, from FacturaATR when that
                        ' array exists and otherwise from OtrasFacturas.
                        If Mensaje.Facturas.FacturaATR IsNot Nothing Then
                            NumFac = Mensaje.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.CodigoFiscalFactura
                        Else
                            NumFac = Mensaje.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.CodigoFiscalFactura
                        End If

                        CodigoEmisora = Mensaje.Cabecera.CodigoREEEmpresaEmisora
                        cups = Mensaje.Cabecera.CUPS
                        Dim ya As String

                        ' An invoice counts as already imported when a row matches the same
                        ' company, fiscal invoice code and issuing company code.
                        Dim sqlYa As New SqlCommand("Select * from FacturasXML where Empresa=@empresa and NumFactura = @numFac and codEmisora=@codEmisora", db)
                        sqlYa.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = NumFac
                        sqlYa.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = CodigoEmisora
                        sqlYa.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                        ' ExecuteScalar returns Nothing when no row matches, so ya stays Nothing
                        ' only for new invoices.
                        ya = CStr(sqlYa.ExecuteScalar)

                        If ya Is Nothing Then

                            Dim EsOtros As Boolean

                            If Mensaje.Facturas.FacturaATR IsNot Nothing Then
                                EsOtros = False
                                MotivoFact = Mensaje.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.MotivoFacturacion
                                fechaFactura = Mensaje.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.FechaFactura
                            Else
                                EsOtros = True
                                MotivoFact = Mensaje.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.MotivoFacturacion
                                fechaFactura = Mensaje.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.FechaFactura
                            End If

                            ' The enum value's name has the form ItemNN, so the match is on that
                            ' text; Item06 and Item11 both give Energia/Inspección, and any other
                            ' value gives Sin tipo with code 00.
                            Select Case MotivoFact.ToString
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

                            ' Each new invoice starts as Abierto and is dated with today's date,
                            ' not the invoice date; incidences 1 to 3 later change the state to
                            ' Rechazado.
                            estado = "Abierto"
                            fecha = Date.Now.Date

                            Dim ultimo As Object
                            ' The CUPS is cut to its first 20 characters and searched as a prefix.
                            ' A 22-character CUPS therefore matches a stored 20-character one, and
                            ' also any longer one with the same start.
                            If cups.Length > 20 Then
                                ultimo = (cups.Substring(0, 20))
                            Else
                                ultimo = cups
                            End If

                            Dim CodClienteBuscar As SqlCommand
                            ' The first lookup depends on ProrratearLecturasCambioTitular(). When
                            ' it returns 1 only active subscribers with ApliMax 'P' qualify;
                            ' otherwise any active subscriber whose ApliMax is not 'T' does, with
                            ' a null ApliMax treated as empty.
                            If ProrratearLecturasCambioTitular() = 1 Then
                                CodClienteBuscar = New SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Alta' and isnull(Abonados.ApliMax,'')='P'", db)
                            Else
                                CodClienteBuscar = New SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Alta' and isnull(Abonados.ApliMax,'')<>'T' ", db)
                            End If

                            CodClienteBuscar.Parameters.Add("@cups", SqlDbType.NVarChar).Value = ultimo + "%"
                            CodClienteBuscar.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                            ' CInt of a Nothing result is 0, so 0 means no subscriber was found
                            ' and the next fallback runs.
                            CodClienteFactura = CInt(CodClienteBuscar.ExecuteScalar)

                            ' The second fallback only runs in the 'P' mode and accepts any active
                            ' subscriber. ExecuteScalar takes the first row, so the ORDER BY
                            ' decides which subscriber wins when several share the prefix.
                            If CodClienteFactura = 0 And ProrratearLecturasCambioTitular() = 1 Then
                                CodClienteBuscar = New SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Alta' order by Abonados.FechaBaja desc", db)
                                CodClienteBuscar.Parameters.Add("@cups", SqlDbType.NVarChar).Value = ultimo + "%"
                                CodClienteBuscar.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                CodClienteFactura = CInt(CodClienteBuscar.ExecuteScalar)
                            End If
                            ' The last fallback takes the subscriber with the most recent
                            ' FechaBaja among those marked Baja. If that finds nobody too, the row
                            ' is inserted with customer code 0.
                            If CodClienteFactura = 0 Then
                                CodClienteBuscar = New SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Baja'  order by Abonados.FechaBaja desc", db)
                                CodClienteBuscar.Parameters.Add("@cups", SqlDbType.NVarChar).Value = ultimo + "%"
                                CodClienteBuscar.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                CodClienteFactura = CInt(CodClienteBuscar.ExecuteScalar)

                            End If

                            'C.1 Validación frente a errores temporales
                            Dim incidencia As Integer = 0
                            Dim Codigoemi As String = ""
                            Codigoemi = Mensaje.Cabecera.CodigoREEEmpresaEmisora

                            ' Incidence 1 is raised when the issuing company code is not
                            ' registered as a distributor for this company.
                            Dim ComprobarIncidencia As New SqlCommand("select empresa from EmpresasDistribuidoras where empresa=" & CodigoEmpresa & " and codigo=@codigo", db)
                            ComprobarIncidencia.Parameters.Add("@codigo", SqlDbType.NVarChar).Value = Codigoemi
                            Dim existe As Object = ComprobarIncidencia.ExecuteScalar
                            'Codigo 1
                            If existe Is Nothing Then
                                bsFacturas.RowFilter = "Codigo=1"
                                If incidencia = 0 Then
                                    incidencia = 1
                                    estado = "Rechazado"
                                End If
                                ' The catalogue must hold a row for each code used here; with no
                                ' matching row, bsFacturas(0) throws and the outer Catch stops the
                                ' whole import.
                                textoIncidencias += bsFacturas(0).Item("Texto") & ". "
                            End If
                            Dim Codigocomer As String = ""
                            Codigocomer = Mensaje.Cabecera.CodigoREEEmpresaDestino

                            ' Incidence 2 is raised when the destination company code is not
                            ' registered as a retailer for this company.
                            Dim ComprobarIncidenciaComer As New SqlCommand("select empresa from Comercializadoras where empresa=" & CodigoEmpresa & " and codigo=@codigo", db)
                            ComprobarIncidenciaComer.Parameters.Add("@codigo", SqlDbType.NVarChar).Value = Codigocomer
                            Dim existeComer As Object = ComprobarIncidenciaComer.ExecuteScalar
                            'Codigo 2
                            If existeComer Is Nothing Then
                                bsFacturas.RowFilter = "Codigo=2"
                                If incidencia = 0 Then
                                    incidencia = 2
                                    estado = "Rechazado"
                                End If
                                textoIncidencias += bsFacturas(0).Item("Texto") & ". "

                            End If
                            ' Incidence 3 is raised when no subscriber of this company has a CUPS
                            ' with the same 20-character prefix, whatever its status.
                            Dim ComprobarIncidenciaCups As New SqlCommand("select cups from abonados where empresa=" & CodigoEmpresa & " and cups like @cups", db)
                            ComprobarIncidenciaCups.Parameters.Add("@cups", SqlDbType.NVarChar).Value = ultimo & "%"
                            Dim existeCups As Object = ComprobarIncidenciaCups.ExecuteScalar
                            'Codigo 3
                            If existeCups Is Nothing Then
                                bsFacturas.RowFilter = "Codigo=3"
                                If incidencia = 0 Then
                                    incidencia = 3
                                    estado = "Rechazado"
                                End If
                                textoIncidencias += bsFacturas(0).Item("Texto") & ". "
                            End If

                            ' Invoice types other than N, G and C give code 10, G gives 21 and C
                            ' gives 22, and N adds nothing. Unlike codes 1 to 3, these codes leave
                            ' the state unchanged and the file still goes to Aceptados.
                            If Mensaje.Facturas.FacturaATR IsNot Nothing Then
                                If Mensaje.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura <> FacturacionV3.TipoFactura.N And Mensaje.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura <> FacturacionV3.TipoFactura.G And Mensaje.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura <> FacturacionV3.TipoFactura.C Then
                                    bsFacturas.RowFilter = "Codigo=10"
                                    If incidencia = 0 Then
                                        incidencia = 10
                                    End If
                                    textoIncidencias += bsFacturas(0).Item("Texto") & ". "
                                Else
                                    If Mensaje.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura = FacturacionV3.TipoFactura.G Then
                                        bsFacturas.RowFilter = "Codigo=21"
                                        If incidencia = 0 Then
                                            incidencia = 21
                                        End If
                                        textoIncidencias += bsFacturas(0).Item("Texto") & ". "
                                    ElseIf Mensaje.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura = FacturacionV3.TipoFactura.C Then
                                        bsFacturas.RowFilter = "Codigo=22"
                                        If incidencia = 0 Then
                                            incidencia = 22
                                        End If
                                        textoIncidencias += bsFacturas(0).Item("Texto") & ". "
                                    End If
                                End If

                            Else
                                ' Same type check as above, applied to the first entry of
                                ' OtrasFacturas.
                                If Mensaje.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura <> FacturacionV3.TipoFactura.N And Mensaje.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura <> FacturacionV3.TipoFactura.G And Mensaje.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura <> FacturacionV3.TipoFactura.C Then
                                    bsFacturas.RowFilter = "Codigo=10"
                                    If incidencia = 0 Then
                                        incidencia = 10
                                    End If
                                    textoIncidencias += bsFacturas(0).Item("Texto") & ". "
                                Else
                                    If Mensaje.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura = FacturacionV3.TipoFactura.G Then
                                        bsFacturas.RowFilter = "Codigo=21"
                                        If incidencia = 0 Then
                                            incidencia = 21
                                        End If
                                        textoIncidencias += bsFacturas(0).Item("Texto") & ". "
                                    ElseIf Mensaje.Facturas.OtrasFacturas(0).DatosGeneralesOtrasFacturas.DatosGeneralesFactura.TipoFactura = FacturacionV3.TipoFactura.C Then
                                        bsFacturas.RowFilter = "Codigo=22"
                                        If incidencia = 0 Then
                                            incidencia = 22
                                        End If
                                        textoIncidencias += bsFacturas(0).Item("Texto") & ". "
                                    End If
                                End If
                            End If

                            ' The INSERT has no column list, so the fifteen parameters must follow
                            ' the table's column order. Parameters bind by name, which is why the
                            ' order of the Add calls below does not matter.
                            Dim Facturas As New SqlCommand("INSERT into FacturasXML VALUES (@empresa, @nombre, @fecha, @tipo, @codTipo, @estado, @cups, @codCliente, @codEmisora, @numFac, @feChaFactura, @fichero, @codigoIncidencia, @textoIncidencia,@Retardo)", db)

                            Facturas.Parameters.Add("@nombre", SqlDbType.NVarChar).Value = nombre.ToString
                            Facturas.Parameters.Add("@fecha", SqlDbType.DateTime).Value = fecha
                            Facturas.Parameters.Add("@estado", SqlDbType.NVarChar).Value = estado
                            Facturas.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = tipo
                            Facturas.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = codTipo
                            Facturas.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups
                            Facturas.Parameters.Add("@codCliente", SqlDbType.Int).Value = CodClienteFactura
                            Facturas.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = CodigoEmisora
                            Facturas.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = NumFac
                            Facturas.Parameters.Add("@fechaFactura", SqlDbType.DateTime).Value = fechaFactura
                            ' The XML text read earlier is stored with the row, so the saved
                            ' invoice does not depend on the source file staying in place.
                            Facturas.Parameters.AddWithValue("@fichero", SqlDbType.Xml).Value = strXml
                            Facturas.Parameters.Add("@codigoIncidencia", SqlDbType.Int).Value = incidencia
                            Facturas.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                            Facturas.Parameters.Add("@textoIncidencia", SqlDbType.NVarChar).Value = textoIncidencias
                            ' @Retardo must be added exactly once: inside the loop as S or after
                            ' it as N, depending on esRetardo.
                            Dim esRetardo As Boolean = False
                            Try
                                ' The loop reads FacturaATR(0) directly; for a message that has
                                ' only OtrasFacturas this throws, the outer Catch absorbs it, and
                                ' the flag stays N.
                                For Each faceres As FacturacionV3.ConceptoRepercutibleFact In Mensaje.Facturas.FacturaATR(0).ConceptoRepercutible
                                    Try
                                        Dim ConcepReper As FacturacionV3.ConceptoRepercutible = faceres.ConceptoRepercutible
                                        Dim ConcepRep As String = ConcepReper.ToString
                                        ' The enum name has its Item prefix removed so it can be
                                        ' compared with the plain codes; the first concept
                                        ' matching 86 or 87 sets S and stops the search.
                                        ConcepRep = Replace(ConcepRep, "Item", "")
                                        If ConcepRep = "86" Or ConcepRep = "87" Then
                                            esRetardo = True
                                            Facturas.Parameters.Add("@Retardo", SqlDbType.NVarChar).Value = "S"
                                            Exit For
                                        End If

                                    Catch ex As Exception
                                    End Try
                                Next
                            Catch ex As Exception

                            End Try

                            If esRetardo = False Then
                                Facturas.Parameters.Add("@Retardo", SqlDbType.NVarChar).Value = "N"
                            End If


                            Facturas.ExecuteNonQuery()
                            ' The counter grows for every inserted row, including rows in state
                            ' Rechazado.
                            numImportados += 1
                            ' Codes 0, 10, 21 and 22 count as accepted, and only 1, 2 and 3 send
                            ' the file to Rechazados. Since incidencia keeps the first code found,
                            ' an invoice with an unknown issuer and a C type is filed as rejected.
                            If incidencia = 0 Or incidencia = 10 Or incidencia = 21 Or incidencia = 22 Then 'ahora se incorporan gas
                                Dim docu As New XmlDocument
                                docu.XmlResolver = Nothing
                                ' The file is parsed again from disk and saved as a copy. The
                                ' source file in carpetaXML is left in place, so a later run finds
                                ' it again and treats it as a duplicate.
                                docu.Load(fichero.FullName)
                                'Guardamos el fichero tratado en la carpeta \Aceptados
                                If Not System.IO.Directory.Exists(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & "Aceptados") Then System.IO.Directory.CreateDirectory(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & "Aceptados")

                                ' Save overwrites a copy of the same name already in today's
                                ' folder.
                                docu.Save(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & "Aceptados" & "\" & fichero.Name)
                                docu = Nothing
                                fichero = Nothing
                                Mensaje = Nothing
                                strXml = Nothing
                                x = Nothing
                            Else
                                'nuevo 01/02/2021
                                'Guardamos el fichero no tratado en la carpeta \Rechazados
                                Dim docu2 As New XmlDocument
                                docu2.XmlResolver = Nothing
                                docu2.Load(fichero.FullName)
                                ' Rejected files go to a Rechazados folder built the same way as
                                ' the Aceptados one.
                                If Not System.IO.Directory.Exists(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & "Rechazados") Then System.IO.Directory.CreateDirectory(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & "Rechazados")

                                docu2.Save(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & "Rechazados" & "\" & fichero.Name)
                                docu2 = Nothing
                                fichero = Nothing
                                Mensaje = Nothing
                                strXml = Nothing
                                x = Nothing
                            End If
                        Else 'Si el fichero ya se encuentra metido en la base de datos...
                            ' MensajeGlobalFacturaF1Existente() chooses between one summary count
                            ' shown at the end and a separate message box for each duplicate.
                            If MensajeGlobalFacturaF1Existente() Then
                                NumeroFacturasF1Existente = NumeroFacturasF1Existente + 1
                            Else
                                MessageBox.Show("El fichero " & nombre.ToString & " ya está en la base de datos.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            End If
                            Dim docu As New XmlDocument
                            docu.XmlResolver = Nothing
                            docu.Load(fichero.FullName)
                            ' Duplicates get no new row but are still copied into today's
                            ' Repetidos folder.
                            If Not System.IO.Directory.Exists(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & "Repetidos") Then System.IO.Directory.CreateDirectory(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & "Repetidos")
                            docu.Save(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & "Repetidos" & "\" & fichero.Name)
                            docu = Nothing
                            fichero = Nothing
                            Mensaje = Nothing
                            strXml = Nothing
                            x = Nothing
                        End If
                    End If
                    ' References are released at the end of every iteration, whatever path the
                    ' file took.
                    fichero = Nothing
                    Mensaje = Nothing
                    sqlXml = Nothing
                    strXml = Nothing
                    x = Nothing
                Next
            Else
                ' Declining the confirmation counts as an unsuccessful import for code that reads
                ' erroresImportacion.
                erroresImportacion = True
            End If
            listado.Items.Clear()
            listado = Nothing
            ' The summary appears only when duplicates were counted in the single-message mode
            ' chosen above.
            If NumeroFacturasF1Existente <> 0 Then
                MessageBox.Show(NumeroFacturasF1Existente.ToString & " facturas ya estaban en la base de datos.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
            ' The grid is reloaded after the loop so it includes the rows just inserted.
            CargaGrid()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
            erroresImportacion = True
        End Try
    End Sub

End Class
