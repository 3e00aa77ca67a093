' Imports a list of invoice XML files into the FacturasXML table and files a copy of each one in a
' folder for the current day. Each path is parsed twice: once into an XML string that is stored
' with every inserted row, and once into a DataSet whose cabecera and factura tables drive the
' checks. For each factura row not already stored, the row is classified by tipofactura and its
' subscriber is found by CUPS. It then goes through numbered incidence checks, using lookup tables
' and texts loaded beforehand from IncidenciasXMLFacturas, and is inserted before the file is
' copied to Aceptados or Rechazados. Rows already present send the file to Repetidos instead.
' Every query uses the shared connection db and is scoped by CodigoEmpresa, and the form-level
' textoIncidencias is reset for each file and again for each inserted row.
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports Ionic.Zip
Imports System.Xml
Imports System.IO

Partial Public Class FacturasXml_2017_GAS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Imports every path in lbFicheros. Each invoice row in a file is checked on its own, inserted
    ''' into FacturasXML, and the whole file is saved into a dated folder. An exception ends the
    ''' whole batch, not just the current file.
    ''' </summary>
    Private Sub ImportaSeleccion()

        'Comprobamos si el fichero ya se ha impiortado con anterioridad.
        'Almacenar el xml en la base de datos
        'Guardar el Fichero en la carpeta ´Facturas´
        Try
            ' conectar runs before anything uses db, because every command below executes on that
            ' connection.
            conectar()
            Dim hasta As Integer = lbFicheros.Count
            ' An empty list returns here, before CargaGrid. Answering No at the confirmation below
            ' still reaches CargaGrid.
            If lbFicheros.Count = 0 Then
                MessageBox.Show("No hay ficheros en esta ruta", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            If MessageBox.Show("¿Desea importar " & lbFicheros.Count & " ficheros?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Dim facturasTotales As Integer = 0

                ' All incidence texts are loaded once before the loop. Each check then sets
                ' dv.RowFilter to its own Codigo and reads dv(0)("Texto"). If a code has no row,
                ' dv(0) throws and the outer Catch stops the rest of the batch.
                Dim sql As New SqlCommand("SELECT * FROM IncidenciasXMLFacturas", db)
                Dim da As New SqlDataAdapter(sql)
                Dim xBuilder As New SqlCommandBuilder(da)
                Dim dt As New DataTable
                da.Fill(dt)
                Dim dv As New DataView(dt)

                ' Each entry's ToString is used as a file path. An error in one file stops all the
                ' later files, while the Continue For branches skip only the current one.
                For i As Integer = 0 To lbFicheros.Count - 1
                    Dim importado As Boolean = True
                    Dim sqlx As SqlTypes.SqlXml
                    Dim fi As New FileInfo(lbFicheros(i).ToString)
                    ' textoIncidencias is shared form state, so it is cleared here and again
                    ' before each row's checks so that no text carries over from a previous file.
                    textoIncidencias = ""

                    Dim lector As New XmlTextReader(fi.FullName)
                    ' With no resolver, the reader does not fetch external entities or DTDs
                    ' referenced by the file.
                    lector.XmlResolver = Nothing
                    ' A file that is not well-formed XML is reported and skipped.
                    Dim contenidoXml As String
                    Try
                        ' SqlXml consumes the whole reader, and Value returns the XML text. That
                        ' text later goes into every row inserted from this file. The Finally
                        ' block closes the reader even when Continue For leaves the iteration.
                        sqlx = New SqlTypes.SqlXml(lector)
                        contenidoXml = sqlx.Value
                    Catch ex As XmlException
                        MessageBox.Show("El fichero " & fi.Name & " no es el tipo de fichero esperado.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        Continue For
                    Finally
                        lector.Close()
                    End Try

                    sqlx = Nothing
                    Dim dts As New DataSet
                    ' When ReadXMLFromPath returns False there is no Continue For. importado stays
                    ' False, so the row loop is skipped and execution falls through to the cleanup
                    ' at the end of the iteration.
                    If Not Utilidades.OBJ.ReadXMLFromPath(dts, fi.FullName, "") Then
                        MessageBox.Show("El fichero " & fi.Name & " no es el tipo de fichero esperado.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        importado = False
                    End If
                    If importado Then
                        Dim tipoFactura As String = ""
                        Dim fe As String = fi.Name
                        'Verificamos que el fichero tiene la estructura adecuada.
                        'Tiene que tener: cabecera, factura


                        If Not dts.Tables.Contains("datosempresaemisora") Then
                            MessageBox.Show("El fichero no contiene información acerca de la empresa emisora.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            ' Only this file is skipped, here and at the next two checks.
                            Continue For
                        End If


                        If Not dts.Tables.Contains("factura") Then
                            MessageBox.Show("El fichero no contiene facturas.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            Continue For
                        End If


                        ' cabecera is assumed to exist with at least one row. If it is missing,
                        ' Tables("cabecera") is Nothing and the resulting exception ends the whole
                        ' batch. The "33" comparison is exact, so only that code is refused.
                        If dts.Tables("cabecera")(0)("CodProceso") = "33" Then
                            MessageBox.Show("Opción no permitida para Facturas Tipo 33.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            Continue For
                        End If

                        Dim cups As String, fechaFactura As Date
                        Dim codCliente As Integer
                        Dim numfactura As String
                        ' The emitter code is read once per file from the first cabecera row and
                        ' is shared by all of its factura rows. A non-numeric value throws on this
                        ' implicit conversion.
                        Dim codEmisora As Integer = dts.Tables("cabecera")(0)("empresaemisora")
                        Dim pseudoFactura As String
                        ' Rows are handled independently, so a single file can produce several
                        ' inserts, duplicate messages and copies of the file.
                        For Each fact As DataRow In dts.Tables("factura").Rows
                            Dim resulConsulta As String

                            numfactura = fact("numfactura").ToString
                            Try
                                ' A file without a NumPseudoFactura column throws here, and the
                                ' Catch turns that into an empty string. An empty pseudo-invoice
                                ' is then compared and stored like any other value.
                                pseudoFactura = fact("NumPseudoFactura").ToString
                            Catch ex As Exception
                                pseudoFactura = ""
                            End Try


                            ' The duplicate key is company, invoice number, emitter code and
                            ' pseudo-invoice. A row that differs only in pseudo-invoice counts as
                            ' new.
                            Dim comFactura As New SqlCommand("Select * from FacturasXML where Empresa=@empresa and NumFactura = @numFac and codEmisora=@codEmisora and PseudoFactura=@PseudoFactura", db)

                            comFactura.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = numfactura
                            comFactura.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = codEmisora
                            comFactura.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                            comFactura.Parameters.Add("@PseudoFactura", SqlDbType.NVarChar).Value = pseudoFactura


                            ' ExecuteScalar returns Nothing when no row matches, which is the "not
                            ' yet imported" case. Otherwise the first column of the first match is
                            ' returned.
                            resulConsulta = comFactura.ExecuteScalar

                            If resulConsulta Is Nothing Then
                                'Si no se ha importado la factura...
                                'Almacenar el fichero
                                importado = True
                                ' importado is reset to True for every row, so a skip decided for
                                ' an earlier row does not carry over.
                                tipoFactura = fact("tipofactura").ToString

                                cups = fact("cups").ToString
                                ' The text is converted to Date implicitly using the current
                                ' culture. A value that cannot be parsed throws and ends the
                                ' batch.
                                fechaFactura = fact("fecfactura").ToString
                                Dim tipo As String
                                Dim est As String
                                ' Matching is on the exact text, so "1" or " 01" falls to Case
                                ' Else and is stored as "Sin tipo" with code "00".
                                Select Case tipoFactura.ToString
                                    Case "01"
                                        tipo = "Peaje"
                                        est = "Normal"
                                    Case "11"
                                        tipo = "Peaje"
                                        est = "Pseudofactura"
                                    Case "99"
                                        tipo = "Peaje"
                                        est = "Agregada"
                                    Case Else
                                        tipo = "Sin tipo"
                                        est = "00"
                                End Select

                                'Si las facturas son de 11 o 99 se tienen que controlar de manera especial
                                If est <> "Pseudofactura" Or B703211() = 1 Then
                                    ' And also evaluates both operands. This block applies only to
                                    ' aggregated rows while B703211() returns 1.
                                    If est = "Agregada" And B703211() = 1 Then
                                        ' Unlike the duplicate check, this query matches on
                                        ' company and pseudo-invoice alone. The extra @numFac and
                                        ' @codEmisora parameters do not appear in its text. For
                                        ' example, if a stored row has an empty PseudoFactura, an
                                        ' aggregated row with no NumPseudoFactura column is
                                        ' skipped.
                                        Dim int2 As New SqlCommand("Select * from FacturasXML where Empresa=@empresa and PseudoFactura=@PseudoFactura", db)

                                        int2.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = numfactura
                                        int2.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = codEmisora
                                        int2.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                        int2.Parameters.Add("@PseudoFactura", SqlDbType.NVarChar).Value = pseudoFactura
                                        resulConsulta = int2.ExecuteScalar

                                        If resulConsulta IsNot Nothing Then
                                            importado = False
                                        End If

                                        ' Emitter code 234 skips every aggregated row while
                                        ' B703211() returns 1, whether or not a match was found.
                                        If codEmisora = 234 Then
                                            importado = False
                                        End If

                                    End If

                                    If importado Then
                                        Dim estado As String = "Abierto"
                                        Dim fechaActual As Date = Date.Now.Date
                                        'Modificamos el cups para eliminarle el digito de control
                                        Dim CUPSMod
                                        ' Only the first 20 characters are used for the lookup.
                                        ' With a trailing "%", a 22-character CUPS matches any
                                        ' subscriber whose CUPS starts with the same 20
                                        ' characters, and a CUPS of 20 characters or fewer is used
                                        ' as it is.
                                        If cups.Length > 20 Then

                                            CUPSMod = cups.Substring(0, 20)
                                        Else
                                            CUPSMod = cups
                                        End If
                                        Dim consulta As New SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Alta'", db)
                                        ' A timeout of 0 makes this lookup wait with no limit. The
                                        ' fallback query below keeps the default timeout.
                                        consulta.CommandTimeout = 0
                                        consulta.Parameters.Add("@cups", SqlDbType.NVarChar).Value = CUPSMod & "%"
                                        consulta.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa

                                        ' Subscribers marked 'Alta' are tried first. If no row
                                        ' matches, Nothing converts to 0, which triggers the
                                        ' 'Baja' lookup. If that one also misses, codCliente is
                                        ' stored as 0.
                                        codCliente = consulta.ExecuteScalar

                                        If codCliente = 0 Then
                                            consulta = New SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Baja'", db)
                                            consulta.Parameters.Add("@cups", SqlDbType.NVarChar).Value = CUPSMod & "%"
                                            consulta.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                            codCliente = consulta.ExecuteScalar
                                        End If

                                        'Aquí hacemos todas las comprobaciones para ver si los datos son correctos o no...
                                        Dim codigoincidencia As Integer = 0
                                        textoIncidencias = ""

                                        '1. Comprobamos que la empresa emisora está en la tabla de Empresas Distribuidoras.
                                        Dim empDist As String = ""
                                        empDist = codEmisora
                                        ' The emitter code is concatenated into the SQL text, so
                                        ' it must be numeric. It comes from the Integer
                                        ' codEmisora.
                                        Dim comDist As New SqlCommand("select empresa from EmpresasDistribuidoras where empresa=" & CodigoEmpresa & " and codigo=" & empDist & "", db)
                                        Dim existeEmprDistr As Object = comDist.ExecuteScalar

                                        If existeEmprDistr Is Nothing Then
                                            'Rechazamos la entrada de la factura:
                                            dv.RowFilter = "Codigo=1"
                                            If codigoincidencia = 0 Then
                                                codigoincidencia = 1
                                                estado = "Rechazado"
                                            End If
                                            textoIncidencias += dv(0)("Texto") & ". "
                                        End If


                                        '2. Comprobamos que la empresa destino está en la tabla de comercializadoras

                                        Dim empDest As String = ""
                                        ' The destination company is read from the first cabecera
                                        ' row. It is bound as Int, so a non-numeric value fails
                                        ' when the command runs and ends the batch.
                                        empDest = dts.Tables("cabecera")(0)("empresadestino").ToString

                                        Dim comDest As New SqlCommand("select empresa from Comercializadoras where empresa=" & CodigoEmpresa & " and codigo=@codigo", db)
                                        comDest.Parameters.Add("@codigo", SqlDbType.Int).Value = empDest
                                        Dim existeEmprDEST As Object = comDest.ExecuteScalar

                                        If existeEmprDEST Is Nothing Then
                                            dv.RowFilter = "Codigo=2"
                                            If codigoincidencia = 0 Then
                                                codigoincidencia = 2
                                                estado = "Rechazado"
                                            End If

                                            textoIncidencias += dv(0)("Texto") & ". "
                                        End If

                                        '3. Verificamos que el CUPS está entre los Abonados de Welnerio

                                        'Nota: Aquí a lo mejor tenemos que utilar el cups modificado, porque en las Fallidas
                                        'no tenemos cups modificado, por lo que la comprobación va a fallar


                                        Dim comAbonado As New SqlCommand("select cups from abonados where empresa=" & CodigoEmpresa & " and cups like @cups", db)
                                        ' This check ignores condAbo, so a CUPS that exists only
                                        ' as 'Baja' still passes. It uses the same 20-character
                                        ' prefix as the codCliente lookup.
                                        comAbonado.Parameters.Add("@cups", SqlDbType.NVarChar).Value = CUPSMod & "%"
                                        Dim existeAbonado As Object = comAbonado.ExecuteScalar

                                        If existeAbonado Is Nothing Then
                                            dv.RowFilter = "Codigo=3"
                                            If codigoincidencia = 0 Then
                                                codigoincidencia = 3
                                                estado = "Rechazado"
                                            End If
                                            textoIncidencias += dv(0)("Texto") & ". "
                                        End If

                                        '10. Verificar si la factura es rectificativa. Esto se hace comprobando el valor del campo
                                        'clasefact. En el caso de B7032 no se ha usado este campo (todas las facturas vienen con N)


                                        Dim clasf As String = ""
                                        Try
                                            ' A missing clasefact column throws here and is
                                            ' treated as "N".
                                            clasf = fact("clasefact").ToString
                                        Catch ex As Exception
                                            clasf = "N"
                                        End Try

                                        ' Code 10 appends its text and is recorded only if no
                                        ' earlier check failed. It never sets estado to Rechazado,
                                        ' so estado stays Abierto unless an earlier check rejected
                                        ' the row.
                                        If clasf <> "N" Then
                                            dv.RowFilter = "Codigo=10"

                                            If codigoincidencia = 0 Then
                                                codigoincidencia = 10
                                            End If
                                            textoIncidencias += dv(0)("Texto") & ". "

                                        End If

                                        ' The VALUES list is positional, so the column order of
                                        ' FacturasXML must match this order. Parameter names only
                                        ' tie each value to its placeholder.
                                        Dim comIncorp As New SqlCommand("INSERT into FacturasXML VALUES (@empresa, @nombre, @fecha, @tipo, @codTipo, @estado, @cups, @codCliente, @codEmisora, @numFac, @feChaFactura, @fichero, @codigoIncidencia, @textoIncidencia,@Pseudofactura)", db)
                                        comIncorp.Parameters.Add("@nombre", SqlDbType.NVarChar).Value = fe.ToString
                                        comIncorp.Parameters.Add("@fecha", SqlDbType.DateTime).Value = fechaActual
                                        comIncorp.Parameters.Add("@estado", SqlDbType.NVarChar).Value = estado
                                        comIncorp.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = tipo
                                        comIncorp.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = est
                                        comIncorp.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups
                                        comIncorp.Parameters.Add("@codCliente", SqlDbType.Int).Value = codCliente
                                        comIncorp.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = codEmisora
                                        comIncorp.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = numfactura
                                        comIncorp.Parameters.Add("@fechaFactura", SqlDbType.DateTime).Value = fechaFactura

                                        ' The whole file's XML text is stored on every row
                                        ' inserted from that file, not just the current factura.
                                        comIncorp.Parameters.AddWithValue("@fichero", SqlDbType.Xml).Value = contenidoXml
                                        comIncorp.Parameters.Add("@codigoIncidencia", SqlDbType.Int).Value = codigoincidencia
                                        comIncorp.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa

                                        comIncorp.Parameters.Add("@textoIncidencia", SqlDbType.NVarChar).Value = textoIncidencias
                                        comIncorp.Parameters.Add("@PseudoFactura", SqlDbType.NVarChar).Value = pseudoFactura

                                        comIncorp.ExecuteNonQuery()

                                        ' This counts inserted invoice rows, not files. Rows
                                        ' skipped as duplicates, Q1 rows or already-imported
                                        ' pseudo-invoices are not counted.
                                        facturasTotales += 1

                                        'Si la factura está rechazada se aparta:
                                        If codigoincidencia = 0 Or codigoincidencia = 10 Then
                                            Dim docXml As XmlDocument
                                            docXml = New XmlDocument()
                                            docXml.XmlResolver = Nothing

                                            ' The file is reloaded and written back through
                                            ' XmlDocument. The saved copy is the re-serialized
                                            ' document under the same name, so a later row from
                                            ' the same file overwrites it.
                                            docXml.Load(fi.FullName)
                                            ' The folder path is built from the year, month and
                                            ' day of Date.Now without zero-padding, so a
                                            ' single-digit month or day appears as one digit.
                                            ' CreateDirectory also creates any missing parent
                                            ' folders.
                                            If Not IO.Directory.Exists(AppPath(True) & "FacturasXML\" &
                                                                        Date.Now.Year & "-" & Date.Now.Month & "\" &
                                                                        Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados") Then

                                                IO.Directory.CreateDirectory(AppPath(True) & ("FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados"))
                                            End If

                                            docXml.Save(AppPath(True) & "FacturasXML\" &
                                                                        Date.Now.Year & "-" & Date.Now.Month & "\" &
                                                                        Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados\" & fi.Name)


                                            docXml = Nothing

                                        Else
                                            ' Rows with codes 1, 2 or 3 are filed under
                                            ' Rechazados, using the same dated layout and the same
                                            ' overwrite rule for the name.
                                            Dim docXml As XmlDocument
                                            docXml = New XmlDocument()
                                            docXml.XmlResolver = Nothing

                                            docXml.Load(fi.FullName)
                                            If Not IO.Directory.Exists(AppPath(True) & "FacturasXML\" &
                                                                        Date.Now.Year & "-" & Date.Now.Month & "\" &
                                                                        Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados") Then

                                                IO.Directory.CreateDirectory(AppPath(True) & ("FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados"))
                                            End If

                                            docXml.Save(AppPath(True) & "FacturasXML\" &
                                                                        Date.Now.Year & "-" & Date.Now.Month & "\" &
                                                                        Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados\" & fi.Name)
                                            docXml = Nothing

                                        End If

                                    Else
                                        ' This branch is reached only for aggregated rows that
                                        ' were skipped. It shows the message even when the reason
                                        ' was emitter 234 rather than a matching pseudo-invoice.
                                        MessageBox.Show("La pseudofactura " & pseudoFactura.ToString & " Ya se ha importado en un B7032-11. No se procesará.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                    End If

                                Else
                                    MessageBox.Show("El fichero " & fe.ToString & " tiene facturas Q1. No se procesarán.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                End If

                            Else
                                ' Each already-stored row shows this message and rewrites the file
                                ' into Repetidos, so a file with several stored rows is saved
                                ' there once per row, under the same name.
                                MessageBox.Show("El fichero " & fe.ToString & " ya está en la base de datos.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                Dim docXml As XmlDocument
                                docXml = New XmlDocument()
                                docXml.XmlResolver = Nothing

                                docXml.Load(fi.FullName)
                                If Not IO.Directory.Exists(AppPath(True) & "FacturasXML\" &
                                                                        Date.Now.Year & "-" & Date.Now.Month & "\" &
                                                                        Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos") Then

                                    IO.Directory.CreateDirectory(AppPath(True) & ("FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos"))
                                End If

                                docXml.Save(AppPath(True) & "FacturasXML\" &
                                                                        Date.Now.Year & "-" & Date.Now.Month & "\" &
                                                                        Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos\" & fi.Name)
                                docXml = Nothing

                            End If
                        Next
                    End If
                    ' Clearing these per-file locals ensures no XML text from the previous file is
                    ' left over when the next iteration starts.
                    fi = Nothing
                    sqlx = Nothing
                    contenidoXml = Nothing
                Next
                ' The plural message is used for every count except exactly 1, including 0.
                If facturasTotales <> 1 Then
                    MessageBox.Show("Importadas " & facturasTotales & " facturas", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Else
                    MessageBox.Show("Importada " & facturasTotales & " fichero", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            End If
            ' The grid is reloaded after the batch finishes or after the user declines. It is not
            ' reloaded when an exception reaches the Catch below.
            CargaGrid()
        Catch ex As Exception
            ' Any exception ends the remaining files as well as the current one. Only its message
            ' is shown, with no indication of which file or row caused it.
            MessageBox.Show(ex.Message, "Welnerio")


        End Try

    End Sub

End Class
