' Imports the invoice XML files listed in lbFicheros into the FacturasXML table and files a copy
' of each one under dated folders. Each file is parsed twice: once whole, to keep its XML text,
' and once into a DataSet whose "cabecera" and "factura" tables drive the checks. Each factura row
' is checked for duplicates, its type code is mapped, and it is run against the distributor,
' retailer and CUPS lookups. Every failed check appends text from IncidenciasXMLFacturas, and the
' row is then inserted with an incidence code that decides whether the copy goes to Aceptados or
' Rechazados. All queries share db and CodigoEmpresa, and CargaGrid runs once the batch finishes.
Imports System.Data.SqlClient
Imports System.Xml
Imports System.IO

Partial Public Class FacturasXml_GAS
    Inherits System.Windows.Forms.Form

    Private Sub ImportaSeleccion()
        Dim Cont, Fichero As Integer
        Dim Ruta, fechaFac, estado, tipoFac, codTipoFac, cups1 As String
        Dim pseudo As String
        Try
            ' Every query below runs on db, so this call has to come before any of them.
            conectar()
            Cont = lbFicheros.Count
            ' With an empty list the method returns here, before CargaGrid, so the grid is not
            ' refreshed.
            If lbFicheros.Count = 0 Then
                MessageBox.Show("No hay ficheros en esta ruta", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            ' If the user answers No, nothing is imported but CargaGrid still runs after the End
            ' If.
            If MessageBox.Show("¿Desea importar " & lbFicheros.Count & " ficheros?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                ' The incidence table is loaded once for the whole batch, and dv is then filtered
                ' per check by Codigo to fetch each message text.
                Dim comandoSql As New SqlCommand("SELECT * FROM IncidenciasXMLFacturas", db)
                Dim da As New SqlDataAdapter(comandoSql)
                Dim builder As New SqlCommandBuilder(da)
                Dim table As New DataTable()
                'fill table with incidencias
                da.Fill(table)
                Dim dv As New DataView(table)
                ' Fichero is never set before this loop, so it starts at 0 and only grows at each
                ' successful INSERT; it counts invoice rows, not files.
                For a = 0 To Cont - 1
                    Dim fichero1 As System.IO.FileInfo
                    Dim xml1 As System.Data.SqlTypes.SqlXml
                    Dim nombre As String
                    Dim fechaentrada As Date
                    Dim codCliente As Integer
                    Dim fechaFactura As Date
                    Dim empresaEmisora As Integer
                    Dim numFac As String
                    Dim pseudoFactura As String

                    Dim valido As Boolean
                    Dim numdf As Integer

                    valido = True

                    ' Each list entry is used as a full file path.
                    fichero1 = New System.IO.FileInfo(lbFicheros(a).ToString)
                    ' textoIncidencias is module state shared with other code, so it is cleared
                    ' per file here and again per invoice before the checks.
                    textoIncidencias = ""
                    'Comprobamos si el fichero está bien formado
                    Dim lector As New System.Xml.XmlTextReader(fichero1.FullName)
                    lector.XmlResolver = Nothing
                    ' This parses the whole file, so XML that is not well formed fails here and
                    ' the file is reported and skipped. Ruta then holds the XML text that is stored
                    ' in the @fichero column.
                    Try
                        ' The Continue For inside the Try still runs the Finally, so the reader is
                        ' closed for rejected files too.
                        xml1 = New System.Data.SqlTypes.SqlXml(lector)
                        Ruta = xml1.Value
                    Catch ex As XmlException
                        MessageBox.Show("El fichero " & fichero1.Name & " no es el tipo de fichero esperado.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        Continue For
                    Finally
                        lector.Close()
                    End Try
                    xml1 = Nothing
                    Dim datasetFichero As New DataSet
                    Try
                        ' ReadXml infers one DataTable per repeated element name, which is where
                        ' the "cabecera", "factura" and "datosempresaemisora" tables tested below
                        ' come from.
                        datasetFichero.ReadXml(fichero1.FullName)
                    Catch ex As Exception
                        MessageBox.Show("El fichero " & fichero1.Name & " no es el tipo de fichero esperado.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        valido = False
                    End Try

                    If valido Then
                        Dim empresaDestino = ""
                        nombre = fichero1.Name
                        ' Here and at the next two checks only this file is skipped.
                        If Not datasetFichero.Tables.Contains("datosempresaemisora") Then
                            MessageBox.Show("El fichero no contiene información acerca de la empresa emisora.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            Continue For
                        End If
                        If Not datasetFichero.Tables.Contains("factura") Then
                            MessageBox.Show("El fichero no contiene facturas.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            Continue For
                        End If
                        ' This compares the first header row's value with "33" by late binding. A
                        ' file with no "cabecera" table throws here, and the outer Catch then ends
                        ' the whole batch, not just this file.
                        If datasetFichero.Tables("cabecera")(0)("CodProceso") = "33" Then
                            MessageBox.Show("Opción no permitida para Facturas Tipo 33.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            Continue For
                        End If
                        ' Only the first header row is read, so every invoice in the file gets the
                        ' same issuing company code.
                        empresaEmisora = datasetFichero.Tables("cabecera")(0)("empresaemisora")
                        For Each fila As DataRow In datasetFichero.Tables.Item("factura").Rows
                            numFac = fila("numfactura").ToString
                            Dim codCliente1 As Integer
                            Try
                                ' A file without a NumPseudoFactura column throws here, and the
                                ' value falls back to an empty string. The duplicate check then
                                ' matches rows stored with an empty PseudoFactura.
                                pseudoFactura = fila("NumPseudoFactura").ToString
                            Catch ex As Exception
                                pseudoFactura = ""
                            End Try

                            'Comprobamos si existe el fichero
                            Dim comandoSql1 As New SqlCommand("Select * from FacturasXML where Empresa=@empresa and NumFactura = @numFac and codEmisora=@codEmisora and PseudoFactura=@PseudoFactura", db)
                            comandoSql1.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = numFac
                            comandoSql1.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = empresaEmisora
                            comandoSql1.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                            comandoSql1.Parameters.Add("@PseudoFactura", SqlDbType.NVarChar).Value = pseudoFactura
                            ' ExecuteScalar returns Nothing when no row matches, and that is the
                            ' only case that leads on to an import. Any match sends the row to the
                            ' Repetidos branch.
                            Dim idNumSerie As String = comandoSql1.ExecuteScalar()
                            If idNumSerie Is Nothing Then
                                Dim ok As Boolean
                                ok = True
                                tipoFac = fila("tipofactura").ToString
                                cups1 = fila("cups").ToString
                                ' The text date is converted to Date with the current culture's
                                ' rules.
                                fechaFactura = fila("fecfactura").ToString()
                                ' Only the type code is mapped; for example "11" becomes
                                ' Peaje/Pseudofactura, and any other code becomes "Sin tipo"/"00".
                                Select Case tipoFac.ToString
                                    Case "01"
                                        tipoFac = "Peaje"
                                        codTipoFac = "Normal"
                                    Case "11"
                                        tipoFac = "Peaje"
                                        codTipoFac = "Pseudofactura"
                                    Case "99"
                                        tipoFac = "Peaje"
                                        codTipoFac = "Agregada"
                                    Case Else
                                        tipoFac = "Sin tipo"
                                        codTipoFac = "00"
                                End Select

                                ' Pseudofactura rows go on only when B703211() returns 1;
                                ' otherwise the Q1 message at the Else is shown. Every other type
                                ' always goes on.
                                If codTipoFac <> "Pseudofactura" Or B703211() = 1 Then
                                    ' For Agregada rows, when B703211() returns 1, any stored row
                                    ' of this company with the same PseudoFactura blocks the
                                    ' import, whatever its invoice number or issuer.
                                    If codTipoFac = "Agregada" And B703211() = 1 Then
                                        Dim comandoSql2 As New SqlCommand("Select * from FacturasXML where Empresa=@empresa and PseudoFactura=@PseudoFactura", db)
                                        comandoSql2.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = numFac
                                        comandoSql2.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = empresaEmisora
                                        comandoSql2.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                        comandoSql2.Parameters.Add("@PseudoFactura", SqlDbType.NVarChar).Value = pseudoFactura
                                        Dim idNumSerie2 As String = comandoSql2.ExecuteScalar()

                                        If idNumSerie2 IsNot Nothing Then
                                            'No se añade ya que existe en bbdd
                                            ok = False
                                        End If

                                    End If

                                    If ok Then
                                        estado = "Abierto"
                                        fechaentrada = Date.Now.Date

                                        Dim cups2
                                        ' The lookups match by prefix on at most the first 20
                                        ' characters of the CUPS. For example, a 22-character CUPS
                                        ' is cut to 20 and searched as those 20 characters
                                        ' followed by "%".
                                        If cups1.Length > 20 Then
                                            cups2 = cups1.Substring(0, 20)
                                        Else
                                            cups2 = cups1
                                        End If



                                        Dim comandoSql3 As New SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Alta'", db)
                                        comandoSql3.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups2 + "%"
                                        comandoSql3.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                        ' A missing row gives Nothing, which becomes 0 when stored
                                        ' in the Integer. That 0 triggers the fallback search
                                        ' among holders with condAbo "Baja".
                                        codCliente = comandoSql3.ExecuteScalar()

                                        ' If neither search finds a holder, codCliente stays 0 and
                                        ' is inserted as 0.
                                        If codCliente = 0 Then
                                            comandoSql3 = New SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Baja'", db)
                                            comandoSql3.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups2 + "%"
                                            comandoSql3.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                            codCliente = comandoSql3.ExecuteScalar()
                                        End If

                                        ' Only the first failing check sets codigoIncidencia and
                                        ' the Rechazado state, while each failing check appends
                                        ' its text. For example, an unknown distributor plus an
                                        ' unknown CUPS gives code 1 and the text "<text of 1>.
                                        ' <text of 3>. ".
                                        Dim codigoIncidencia As Integer = 0
                                        textoIncidencias = ""
                                        Dim codigoEmpresasEmisoras = ""
                                        codigoEmpresasEmisoras = empresaEmisora
                                        Dim empresa As New SqlCommand("select empresa from EmpresasDistribuidoras where empresa=" & CodigoEmpresa & " and codigo=" & codigoEmpresasEmisoras & "", db)
                                        Dim idEmp As New Object
                                        idEmp = empresa.ExecuteScalar
                                        If idEmp Is Nothing Then
                                            ' dv(0) requires a row with this Codigo in
                                            ' IncidenciasXMLFacturas. Without one, the outer Catch
                                            ' ends the batch.
                                            dv.RowFilter = "Codigo=1"
                                            If codigoIncidencia = 0 Then
                                                codigoIncidencia = 1
                                                estado = "Rechazado"
                                            End If
                                            textoIncidencias += dv(0)("Texto") & ". "
                                        End If
                                        'Rev Válido 20131029
                                        empresaDestino = ""
                                        ' The retailer check uses the destination company from the
                                        ' first header row.
                                        empresaDestino = datasetFichero.Tables("cabecera")(0)("empresadestino").ToString

                                        Dim empresa2 As New SqlCommand("select empresa from Comercializadoras where empresa=" & CodigoEmpresa & " and codigo=@codigo", db)
                                        empresa2.Parameters.AddWithValue("@codigo", empresaDestino)
                                        Dim idEmp2 As New Object
                                        idEmp2 = empresa2.ExecuteScalar
                                        If idEmp2 Is Nothing Then
                                            dv.RowFilter = "Codigo=2"
                                            If codigoIncidencia = 0 Then
                                                codigoIncidencia = 2
                                                estado = "Rechazado"
                                            End If
                                            textoIncidencias += dv(0)("Texto") & ". "
                                        End If


                                        ' Unlike the holder lookup, this check ignores condAbo, so
                                        ' any holder with a matching CUPS prefix avoids incidence
                                        ' 3.
                                        Dim cups As New SqlCommand("select cups from abonados where empresa=" & CodigoEmpresa & " and cups like @cups", db)
                                        cups.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups2 & "%"
                                        Dim idCUPS As New Object
                                        idCUPS = cups.ExecuteScalar
                                        If idCUPS Is Nothing Then
                                            dv.RowFilter = "Codigo=3"
                                            If codigoIncidencia = 0 Then
                                                codigoIncidencia = 3
                                                estado = "Rechazado"
                                            End If
                                            textoIncidencias += dv(0)("Texto") & ". "
                                        End If

                                        Dim claseFacttura As String = ""
                                        ' A missing clasefact column counts as "N", so it raises
                                        ' no incidence.
                                        Try
                                            claseFacttura = fila("clasefact").ToString
                                        Catch ex As Exception
                                            claseFacttura = "N"
                                        End Try
                                        ' Code 10 is recorded only if no earlier check failed, and
                                        ' it leaves estado as Abierto, so the file is still copied
                                        ' to Aceptados.
                                        If Not claseFacttura = "N" Then
                                            dv.RowFilter = "Codigo=10"
                                            If codigoIncidencia = 0 Then
                                                codigoIncidencia = 10
                                            End If
                                            textoIncidencias += dv(0)("Texto") & ". "
                                        End If
                                        'Aquí insertamos los datos en la tabla FacturasXML
                                        Dim comandoSql2 As New SqlCommand("INSERT into FacturasXML VALUES (@empresa, @nombre, @fecha, @tipo, @codTipo, @estado, @cups, @codCliente, @codEmisora, @numFac, @feChaFactura, @fichero, @codigoIncidencia, @textoIncidencia,@Pseudofactura)", db)
                                        ' The INSERT lists values by position with no column
                                        ' names, so the parameters have to follow the FacturasXML
                                        ' column order. Ruta, the XML text read at the start of
                                        ' the file, is stored as @fichero.
                                        comandoSql2.Parameters.Add("@nombre", SqlDbType.NVarChar).Value = nombre.ToString     'Nombre del fichero
                                        comandoSql2.Parameters.Add("@fecha", SqlDbType.DateTime).Value = fechaentrada
                                        comandoSql2.Parameters.Add("@estado", SqlDbType.NVarChar).Value = estado
                                        comandoSql2.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = tipoFac
                                        comandoSql2.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = codTipoFac
                                        comandoSql2.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups1
                                        comandoSql2.Parameters.Add("@codCliente", SqlDbType.Int).Value = codCliente
                                        comandoSql2.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = empresaEmisora
                                        comandoSql2.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = numFac
                                        comandoSql2.Parameters.Add("@fechaFactura", SqlDbType.DateTime).Value = fechaFactura
                                        comandoSql2.Parameters.AddWithValue("@fichero", SqlDbType.Xml).Value = Ruta
                                        comandoSql2.Parameters.Add("@codigoIncidencia", SqlDbType.Int).Value = codigoIncidencia
                                        comandoSql2.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                        comandoSql2.Parameters.Add("@textoIncidencia", SqlDbType.NVarChar).Value = textoIncidencias
                                        comandoSql2.Parameters.Add("@PseudoFactura", SqlDbType.NVarChar).Value = pseudoFactura
                                        comandoSql2.ExecuteNonQuery()
                                        ' One file with three accepted invoice rows adds 3 here.
                                        Fichero = Fichero + 1
                                        ' The copy is saved once per inserted row. A file with
                                        ' several invoices is written again under the same name,
                                        ' and it can end up in both Aceptados and Rechazados when
                                        ' its rows get different codes.
                                        If codigoIncidencia = 0 Or codigoIncidencia = 10 Then
                                            'Aceptados
                                            Dim doc1 As New XmlDocument
                                            doc1.XmlResolver = Nothing
                                            doc1.Load(fichero1.FullName)
                                            ' Month and day are joined without zero padding, so
                                            ' March gives "-3" in the folder name rather than
                                            ' "-03".
                                            If Not Directory.Exists(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados") Then
                                                Directory.CreateDirectory(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados")
                                            End If
                                            doc1.Save(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados\" & fichero1.Name)
                                            doc1 = Nothing
                                        Else
                                            'Rechazado
                                            Dim doc1 As New XmlDocument
                                            doc1.XmlResolver = Nothing
                                            doc1.Load(fichero1.FullName)
                                            If Not Directory.Exists(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados") Then
                                                Directory.CreateDirectory(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados")
                                            End If
                                            doc1.Save(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados\" & fichero1.Name)

                                            doc1 = Nothing
                                        End If
                                    Else
                                        ' Shown once per blocked Agregada row; nothing is inserted
                                        ' or copied for it.
                                        MessageBox.Show("La pseudofactura " & pseudoFactura.ToString & " Ya se ha importado en un B7032-11. No se procesará.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                    End If
                                Else
                                    ' Shown once per Pseudofactura row skipped while B703211() is
                                    ' not 1, so a file with several such rows shows it several
                                    ' times.
                                    MessageBox.Show("El fichero " & nombre.ToString & " tiene facturas Q1. No se procesarán.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                End If
                            Else
                                ' Duplicate rows are not inserted, but the file is still copied to
                                ' the day's Repetidos folder, once per duplicate row.
                                MessageBox.Show("El fichero " & nombre.ToString & " ya está en la base de datos.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                Dim doc1 As New XmlDocument
                                doc1.XmlResolver = Nothing
                                doc1.Load(fichero1.FullName)
                                If Not Directory.Exists(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos") Then
                                    Directory.CreateDirectory(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos")
                                End If
                                doc1.Save(AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos\" & fichero1.Name)
                                doc1 = Nothing
                            End If
                        Next
                    End If
                    fichero1 = Nothing
                    xml1 = Nothing
                    Ruta = Nothing


                Next
                ' The message reports inserted invoice rows. A count of 0 also takes the plural
                ' text.
                If Not Fichero = 1 Then
                    MessageBox.Show("Importadas " & Fichero & " facturas", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("Importada " & Fichero & " fichero", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
            ' CargaGrid reloads the grid after the batch. An exception skips it, because control
            ' jumps straight to the Catch.
            CargaGrid()
        Catch ex As Exception
            ' Any failure not caught by the per-file handlers ends the whole batch here. Rows
            ' already inserted and files already copied stay as they are.
            MessageBox.Show(ex.Message, "Welnerio")

        End Try
    End Sub
End Class
