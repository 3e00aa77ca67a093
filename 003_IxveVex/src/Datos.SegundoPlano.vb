Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml.Serialization
Imports C1.Win.C1TrueDBGrid

Partial Module Datos

    ' Devuelve la fecha del último domingo de Marzo de un año pasado por parámetro
    Private Function FechaUltimoDomingoMarzo(ByVal año As Integer) As Date
        ' If parsing fails, a message is shown and the function returns the default Date value
        ' instead of raising an error.
        Try
            ' Only days 25 to 31 are tried: they are the last seven days of March, so exactly one
            ' of them is a Sunday. The string is parsed with the current culture, which must read
            ' the first number as the day.
            For index = 25 To 31
                ' Devuelve el domingo (de los 7 últimos días del mes) en el que estemos
                If Date.Parse(index & "/" & "3" & "/" & año).DayOfWeek = DayOfWeek.Sunday Then
                    ' Asigna la fecha de retorno
                    FechaUltimoDomingoMarzo = Date.Parse(index & "/" & "3" & "/" & año)
                    ' Sale del bucle
                    Exit For
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Audinfor")
        End Try
    End Function

    ' Devuelve la fecha del último domingo de Octubre de un año pasado por parámetro
    Private Function FechaUltimoDomingoOctubre(ByVal año As Integer) As Date
        ' Same rules as the March version: days 25 to 31 of October hold exactly one Sunday, and a
        ' parse error returns the default Date value.
        Try
            For index = 25 To 31
                ' Devuelve el domingo (de los 7 últimos días del mes) en el que estemos
                If Date.Parse(index & "/" & "10" & "/" & año).DayOfWeek = DayOfWeek.Sunday Then
                    ' Asigna la fecha de retorno
                    FechaUltimoDomingoOctubre = Date.Parse(index & "/" & "10" & "/" & año)
                    ' Sale del bucle
                    Exit For
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Audinfor")
        End Try
    End Function

    ' Inicio de proceso en segundo plano para la exportación de liquidaciones
    Private Sub bgExportaLiqui_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) _
        Handles bgExportaLiqui.DoWork
        ' The log is cleared first so the completion handler sees only this run's errors.
        logErroresExportaLiqui = ""
        Try
            ' Recupera los argumentos pasados de cliente, periodo, tipo y lista de tarifas
            Dim Datos = CType(e.Argument, LiquidacionExportar)

            ' Nothing means there is nothing to export, so no row and no file are written.
            Dim dsTablas = Liquidaciones.CargarCostesDataSet(Datos.Cliente, Datos.Año, Datos.Periodo)

            If dsTablas Is Nothing Then Exit Sub

            ' Carpeta destino de las exportaciones
            If Not Directory.Exists(AppPath(True) & "LiquidacionesPassPool\") Then _
                Directory.CreateDirectory(AppPath(True) & "LiquidacionesPassPool\")
            ' The data set name becomes the root element of the XML.
            dsTablas.DataSetName = "Liquidacion_" & Datos.Cliente & "_" & Datos.Año & "_" & Datos.Periodo

            Dim xmlString As String = dsTablas.GetXml()

            Dim doc As New System.Xml.XmlDocument()
            doc.LoadXml(xmlString)

            Dim archivoSalida As String
            ' Database errors in this block are added to the error log. The Excel
            ' export below runs whether or not the XML was saved.
            Try
                '1. Grabamos la liquidación en la tabla FACTURASCLIENTESLIQUIDACIONES
                Dim CmdXml As New SqlCommand _
                    ("INSERT INTO FACTURASCLIENTESLIQUIDACIONES (EMPRESA,CLIENTE,AÑO,MES,LIQUIDACION,NUMFACTURA) VALUES (@EMPRESA,@CLIENTE,@AÑO,@MES,@LIQUIDACION,@FACTURA)",
                     db)
                CmdXml.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                CmdXml.Parameters.Add("@CLIENTE", SqlDbType.Int).Value = Datos.Cliente
                CmdXml.Parameters.Add("@AÑO", SqlDbType.Int).Value = Datos.Año
                CmdXml.Parameters.Add("@MES", SqlDbType.Int).Value = Datos.Periodo
                CmdXml.Parameters.Add("@FACTURA", SqlDbType.Int).Value = FacturaLiqui

                ' Unicode makes the XML declaration say utf-16, which matches the .NET string
                ' passed as the Xml parameter. SQL Server can reject a UTF-8 declaration on a
                ' string value.
                Dim xml As String = Serialize(New XmlSerializer(doc.GetType), doc, System.Text.Encoding.Unicode)

                CmdXml.Parameters.Add("@LIQUIDACION", SqlDbType.Xml).Value = xml
                If db.State <> ConnectionState.Open Then
                    db.Open()
                End If
                Dim ErrorXML As Boolean = False
                ' Any insert failure leads to the update attempt, not only a duplicate row. If the
                ' update also fails, the error is added to the error log.
                Try
                    CmdXml.ExecuteNonQuery()
                Catch ex As Exception
                    ErrorXML = True
                End Try
                If ErrorXML Then
                    ' The same parameters are reused. Only LIQUIDACION is overwritten on the row
                    ' that matches company, client, year, month and invoice.
                    CmdXml.CommandText =
                        "UPDATE FACTURASCLIENTESLIQUIDACIONES SET LIQUIDACION=@LIQUIDACION WHERE EMPRESA=@EMPRESA AND CLIENTE=@CLIENTE AND AÑO=@AÑO AND MEs=@MES AND NUMFACTURA=@FACTURA "
                    If db.State <> ConnectionState.Open Then
                        db.Open()
                    End If
                    Try
                        CmdXml.ExecuteNonQuery()
                    Catch ex As Exception
                        Dim ErrorXML2 As Boolean = False
                        logErroresExportaLiqui += ex.Message & vbCrLf
                    End Try
                End If
            Catch ex As Exception
                logErroresExportaLiqui += ex.Message & vbCrLf
            End Try

            ' Se carga el nombre del archivo según los parámetros pasados
            archivoSalida = AppPath(True) & "LiquidacionesPassPool\" & _
                            "Liquidacion_" & cliente & "_" & _
                            FacturaLiqui & "_" & _
                            Format(Now, "yyyyMMdd_HHmm") & "_" & CierreLiqui & ".xlsx"
            ' Se exporta el dataset a excel
            If dsTablas.Tables.Count = 0 Then Exit Sub
            ' This is reached only when the data set has at least one table.
            ExcelDataSet(dsTablas, archivoSalida, False)
        Catch ex As Exception
            logErroresExportaLiqui += ex.Message & vbCrLf
        End Try
    End Sub

    Public Function Serialize(ByVal Serializer As XmlSerializer, ByVal objToSerialize As Object, ByVal EncodingMode As System.Text.Encoding) As String
        Try
            ' Inicializa el valor de entrada
            Dim serializedString As String = String.Empty

            ' Inicializa el MemoryStream y el StreamWriter
            Dim writer As New MemoryStream                      ' Depósito del objeto a serializar
            Dim sw As New StreamWriter(writer, EncodingMode)    ' Escritor de información serializada

            ' Serializa el objeto
            Serializer.Serialize(sw, objToSerialize)

            ' Vacia el buffer y pasa los datos
            sw.Flush()      ' Vuelca el contenido del StreamWriter al MemoryStream
            ' Without rewinding, ReadToEnd would start at the end of the stream and return an
            ' empty string.
            writer.Position = 0 ' Deja el MemoryStream posicionado en 0

            ' Crea un objeto StreamReader
            Dim reader As New StreamReader(writer, EncodingMode)    ' Lee el contenido del MemoryStream
            serializedString = reader.ReadToEnd()

            ' Cierra los streams
            reader.Dispose()
            ' The streams are disposed only on success; an exception skips these lines.
            sw.Dispose()
            writer.Dispose()

            ' Retorna la cadena serializada
            Return serializedString
        Catch ex As Exception
            ' The error is rethrown to the caller, whose surrounding Try logs it.
            Throw
        End Try
    End Function

    ' Fin de proceso en segundo plano para la exportación de liquidaciones
    Private Sub bgExportaLiqui_RunWorkerCompleted(ByVal sender As Object,
                                                  ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
        Handles bgExportaLiqui.RunWorkerCompleted
        activo = False

        ' The file name has minute precision, so two failed runs for the same client and invoice
        ' within one minute write to the same file.
        If logErroresExportaLiqui.Trim() <> "" Then
            Dim Path As String
            If Not Directory.Exists(AppPath(True) + "LiquidacionesPassPool\" + "Erroneas") Then
                Directory.CreateDirectory(AppPath(True) + "LiquidacionesPassPool\" + "Erroneas")
            End If

            Path = AppPath(True) & "LiquidacionesPassPool\" & _
                            "Erroneas\Liquidacion_" & cliente & "_" & _
                            FacturaLiqui & "_" & _
                            Format(Now, "yyyyMMdd_HHmm") & ".txt"


            ' This constructor creates or overwrites the file.
            Dim dbfile As New IO.StreamWriter(Path)
            dbfile.Write(logErroresExportaLiqui)
            dbfile.Flush()
            dbfile.Close()
            dbfile.Dispose()
        End If

        ' The application exits after every export, whether it succeeded or failed.
        Application.Exit()
    End Sub

    Private Sub bgGeneraF5D_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) _
        Handles bgGeneraF5D.DoWork
        Try

            ' Any value other than "TCurvas" takes this branch, including an empty or unset value.
            ' The invoice numbers must be stamped first, because the F5D query selects CCH_FACT
            ' rows by NUMFACTURA. GrabarNumerosFactura handles its own errors, so the files are
            ' still written even if stamping stopped partway.
            If OrigenF5D <> "TCurvas" Then
                GrabarNumerosFactura(CType(e.Argument, List(Of DatosF5D)))
                GeneraFicherosF5DCCH_FACT(CType(e.Argument, List(Of DatosF5D)))
            Else
                GeneraFicherosF5DTCurvas(CType(e.Argument, List(Of DatosF5D)))
            End If

        Catch ex As Exception
            MessageBox.Show("Error bgGeneraF5D_DoWork: " & ex.Message, "Audinfor")

        End Try
    End Sub

    Private Sub bgGeneraF5D_RunWorkerCompleted(ByVal sender As Object,
                                            ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
        Handles bgGeneraF5D.RunWorkerCompleted
        Try
            activo = False
            ' The application exits however the F5D job ended.
            Application.Exit()
        Catch ex As Exception
            MessageBox.Show("Error bgGeneraF5D_RunWorkerCompleted: " & ex.Message, "Audinfor")
        End Try
    End Sub

    ''' <summary>
    ''' For each invoice, this looks up its reading period in ReciboGrafico and writes the invoice
    ''' number on that client's CCH_FACT rows inside the period.
    ''' </summary>
    Private Sub GrabarNumerosFactura(DatosF5DIn As List(Of DatosF5D))
        Try

            Dim Cmd1 As New SqlCommand("UPDATE CCH_FACT " &
                                "SET NUMFACTURA=@NUMFACTURA " &
                                 "WHERE EMPRESA=@EMPRESA AND CLIENTE=@CLIENTE " &
                                 "AND FECHAMED >=@FECHADESDE AND FECHAMED <=@FECHAHASTA",
                                dbTM)
            Cmd1.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            Cmd1.Parameters.Add("@CLIENTE", SqlDbType.Int)
            Cmd1.Parameters.Add("@FECHADESDE", SqlDbType.DateTime)
            Cmd1.Parameters.Add("@FECHAHASTA", SqlDbType.DateTime)
            Cmd1.Parameters.Add("@NUMFACTURA", SqlDbType.Int)
            ' A timeout of 0 means the command never times out.
            Cmd1.CommandTimeout = 0

            ' Montamos el command que obtiene las fechas mínimas y máximas por factura
            Dim cmdFechasFactura As New SqlCommand("Select FechaLecturaAnt, FechaLectura " &
                                                    "from ReciboGrafico " &
                                                    "where empresa=@empresa and NumFactura=@NumeroFactura", db)
            cmdFechasFactura.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmdFechasFactura.Parameters.Add("@NumeroFactura", SqlDbType.Int)
            cmdFechasFactura.CommandTimeout = 0




            ' Para cada objeto DatosF5D grabamos el número de factura
            For Each DatosReg In DatosF5DIn

                ' Actualizamos la CCH_Fact con el numero de factura
                Cmd1.Parameters("@CLIENTE").Value = DatosReg.Cliente
                cmdFechasFactura.Parameters("@NumeroFactura").Value = DatosReg.NumeroFactura


                Dim daFechas As SqlDataAdapter = New SqlDataAdapter(cmdFechasFactura)
                Dim dtFechasFactura As New DataTable
                ' The adapter opens and closes db itself when the connection is closed.
                daFechas.Fill(dtFechasFactura)

                ' At least one row is expected, and only the first row is used. No row, or a null
                ' date, raises an error that ends the loop, so earlier invoices stay stamped and
                ' later ones are skipped.
                Dim FechaLecturaAnt As Date = CType(dtFechasFactura(0)(0), Date)
                Dim FechaLectura As Date = CType(dtFechasFactura(0)(1), Date)
                ' The window starts one hour after the previous reading and ends at the current
                ' reading inclusive. The previous invoice's window already ended inclusively at
                ' that earlier instant. For example, a previous reading at 00:00 stamps rows from
                ' 01:00 through the current reading.
                FechaLecturaAnt = FechaLecturaAnt.AddHours(1.0)

                FechaLectura = FechaLectura
                Cmd1.Parameters("@FECHADESDE").Value = FechaLecturaAnt
                Cmd1.Parameters("@FECHAHASTA").Value = FechaLectura
                Cmd1.Parameters("@NUMFACTURA").Value = DatosReg.NumeroFactura

                If dbTM.State <> ConnectionState.Open Then
                    dbTM.Open()
                End If
                Cmd1.ExecuteNonQuery()

            Next


        Catch ex As Exception
            MessageBox.Show("GrabarNumerosFactura error: " & ex.Message, "Audinfor")

        End Try
    End Sub

    ''' <summary>
    ''' This writes one file per retailer, named
    ''' F5D_&lt;distributor&gt;_&lt;retailer&gt;_&lt;yyyyMMdd&gt;.&lt;version&gt;, with each
    ''' invoice's stamped curve rows.
    ''' </summary>
    Private Sub GeneraFicherosF5DCCH_FACT(DatosF5DIn As List(Of DatosF5D))
        Try

            Dim Cmd7 As New SqlCommand("Select * from (" _
                   & "SELECT CCH_FACT.CLIENTE, CCH_FACT.CUPS, FECHAMED, EPOCA, ACTIVAEINC, ACTIVASINC, " &
                   "REACTIVA1INC, REACTIVA2INC, REACTIVA3INC, REACTIVA4INC, " &
                   "INDICADOROBTENCION, @COMERCIALIZADORA as EMPPEAJE, NumFactura " &
                   " FROM CCH_FACT " &
                   " left join [" & Replace(nombreBD, "]", "]]") & "].[dbo].Abonados a on CCH_FACT.EMPRESA = a.empresa and CCH_FACT.CLIENTE = a.codabonado " &
                   " WHERE CCH_FACT.NUMFACTURA = @FACTURA and CCH_FACT.CLIENTE = @CLIENTE and CCH_FACT.Empresa = @Empresa " &
                   " and CCH_FACT.CUPS <> ''" & ") as CCH_FACT " &
                   " order by CCH_FACT.CLIENTE, CCH_FACT.CUPS, CCH_FACT.fechamed, CCH_FACT.Epoca DESC ", dbTM)

            Cmd7.CommandTimeout = 0
            '' Parametros en Cmd7
            Cmd7.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Cmd7.Parameters.Add("@CLIENTE", SqlDbType.NVarChar)
            Cmd7.Parameters.Add("@FACTURA", SqlDbType.Int)
            Cmd7.Parameters.Add("@COMERCIALIZADORA", SqlDbType.Int)

            Dim TipoArchivo As String = ""
            Dim FileArchivo As String = ""
            Dim CodigoEmpresaDis As String = getCodigoEmpresaDis()
            Dim Fichero As StreamWriter = Nothing
            Dim strArchivo As FileStream = Nothing
            Dim nombrefichero As String = ""
            Dim EpocaNumerico As Integer
            ' con un Linq agrupamos los datos por comercializadora
            Dim Comerc = From ele In DatosF5DIn
                         Group ele By ele.Comercializadora Into Group

            For Each Comer In Comerc
                Cmd7.Parameters("@COMERCIALIZADORA").Value = Comer.Comercializadora

                Dim dt7 As New DataTable
                ' Nombre de la comercializadora
                Dim DatoNumerico = Comer.Comercializadora
                If DatoNumerico.ToString.Trim <> "" Then
                    ' The code is padded to four digits, so 21 becomes "0021". Longer codes are
                    ' not cut.
                    FileArchivo = DatoNumerico.ToString.PadLeft(4, "0"c)
                Else
                    FileArchivo = "0000"
                End If
                'Compone el nombre del archivo
                TipoArchivo = "F5D" & "_" & CodigoEmpresaDis & "_" & FileArchivo & "_" & _
                    Now.ToString("yyyyMMdd")

                Dim Version As String = getVersion(TipoArchivo)
                If Not Directory.Exists(AppPath(True) + "FicherosF5D\") Then
                    Directory.CreateDirectory(AppPath(True) + "FicherosF5D\")
                End If

                nombrefichero = AppPath(True) + "FicherosF5D\" & TipoArchivo & "." & Version
                ' File.Create overwrites an existing file with the same name and version.
                strArchivo = System.IO.File.Create(nombrefichero)
                ' Crea la instancia del fichero
                Fichero = New StreamWriter(strArchivo, System.Text.Encoding.ASCII)
                Fichero.AutoFlush = True
                'Recorre las facturas
                Try

                For Each ReciboGrafico As DatosF5D In Comer.Group
                    ' Asignamos variables cliente y factura
                    Cmd7.Parameters("@CLIENTE").Value = ReciboGrafico.Cliente
                    Cmd7.Parameters("@FACTURA").Value = ReciboGrafico.NumeroFactura

                    Dim da7 As New SqlDataAdapter(Cmd7)

                    'aqui obtiene las mediciones del CCH-FACT
                    dt7 = New DataTable
                    da7.Fill(dt7)
                    If IsNothing(dt7) = False AndAlso dt7.Rows.Count > 0 Then
                        For Each rwCCH As DataRow In dt7.Rows
                            ' Pasamos la EPOCA
                            'If Epoca Standar debe quedar el segundo dato con valor 0
                            '   Del mismo modo si hay fallos podria ser de valor W, se toma como 0
                            ' si es EPOCA Detallada, el valor es 1
                            If rwCCH("EPOCA").Equals("W") OrElse rwCCH("EPOCA").ToString = "0" Then
                                EpocaNumerico = 0
                            Else
                                EpocaNumerico = 1
                            End If
                            ' Each line has 12 fields, each followed by ";", and the 11th field is
                            ' always 1. In the date format, "/" is replaced by the current
                            ' culture's date separator.
                            Fichero.WriteLine(rwCCH("CUPS").ToString & ";" _
                                & DateTime.Parse(CStr(rwCCH("FechaMed"))).ToString("yyyy/MM/dd HH:mm") & ";" _
                                & EpocaNumerico & ";" _
                                & rwCCH("Activaeinc").ToString & ";" _
                                & rwCCH("activasinc").ToString & ";" _
                                & rwCCH("reactiva1inc").ToString & ";" _
                                & rwCCH("reactiva2inc").ToString & ";" _
                                & rwCCH("reactiva3inc").ToString & ";" _
                                & rwCCH("reactiva4inc").ToString & ";" _
                                & rwCCH("indicadorobtencion").ToString & ";" _
                                & 1 & ";" _
                             & rwCCH("NumFactura").ToString & ";")
                        Next
                    End If
                Next
                Finally
                Fichero.Close()
                Fichero.Dispose()
                Fichero = Nothing
                End Try

            Next

        Catch ex As Exception
            MessageBox.Show("GenerarFicherosF5D error: " & ex.Message, "Audinfor")
        End Try
    End Sub

    Private Sub bgGeneraInventario_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) _
        Handles bgGeneraInventario.DoWork
        Try
            GeneraInventario()
        Catch ex As Exception
            MessageBox.Show("Error bgGeneraInventario_DoWork: " & ex.Message, "Audinfor")

        End Try
    End Sub

    Private Sub bgGeneraInventario_RunWorkerCompleted(ByVal sender As Object,
                                            ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
        Handles bgGeneraInventario.RunWorkerCompleted
        Try
            activo = False
            ' The application exits however the inventory job ended.
            Application.Exit()
        Catch ex As Exception
            MessageBox.Show("Error bgGeneraInventario_RunWorkerCompleted: " & ex.Message, "Audinfor")
        End Try
    End Sub

    Private Sub bgReclamacion_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) _
        Handles bgReclamacion.DoWork
        Try

            EnviaReclamacion()
        Catch ex As Exception
            MessageBox.Show("Error bgReclamacion_DoWork: " & ex.Message, "Audinfor")
        End Try
    End Sub

    Private Sub bgReclamacion_RunWorkerCompleted(ByVal sender As Object,
                                            ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
        Handles bgReclamacion.RunWorkerCompleted
        Try
            activo = False
            ' The application exits however the claim job ended.
            Application.Exit()
        Catch ex As Exception
            MessageBox.Show("Error bgReclamacion_RunWorkerCompleted: " & ex.Message, "Audinfor")
        End Try
    End Sub
End Module
