' Builds the F5D hourly-curve export files for the current company, with one file per retailer.
' For each retailer the code reads each invoice's reading window and writes the matching curve
' rows as semicolon-separated lines, then BZip2-compresses the file. The module also carries SEPA
' helpers that fill bank and mandate columns of receipt rows, a loader and lookup for daily
' profile rows, and small readers of company settings. All of them share the module-level
' connections db and dbTM, the company code CodigoEmpresa and the view dvPerfiles. CargarPerfiles
' must run before HayPerfiles can find anything.
Imports CrystalDecisions.Shared
Imports System.Net.Mail
Imports System.Text
Imports System.Xml.XPath
Imports System.ComponentModel
Imports Ionic.Zip.ZipFile
Imports ClosedXML.Excel
Imports System.Security.Cryptography
Imports ICSharpCode.SharpZipLib.BZip2
Imports System.Runtime.InteropServices


Partial Module Datos
#Region "Variables Globales"


#End Region
#Region "DECLARACIONES INICIALES"

#End Region

#Region "F5D"
    ''' <summary>
    ''' Groups the input by retailer and writes one file per group, named
    ''' F5D_&lt;distributor&gt;_&lt;retailer&gt;_&lt;yyyyMMdd&gt;.&lt;version&gt;. For each entry
    ''' the code reads the reading dates from ReciboGrafico, queries the curve rows in that window
    ''' and appends them. The file is closed and compressed before the next group starts. An
    ''' exception anywhere stops all remaining groups, but files already compressed stay on disk.
    ''' </summary>
    Private Sub GeneraFicherosF5DTCurvas(ByVal DatosF5DIn As List(Of DatosF5D))

        Try

            ' Joins TCURVAS to Abonados in the database named by nombreBD to obtain the CUPS, so
            ' curve rows with an empty CUPS are left out. @Comercializadora and @NumFactura come
            ' back as constant columns. This command runs on dbTM, while the invoice lookup below
            ' runs on db.
            Dim cmd As New SqlClient.SqlCommand("Select * from (select t.Cliente, a.cups, FechaMed , Epoca, ActivaeINC, ActivaSInc, Reactiva1INC, Reactiva2INC, Reactiva3INC, Reactiva4INC, Flags as IndicadorObtencion, @Comercializadora as EmpPeaje, @NumFactura as NumFactura FROM TCURVAS t left join [" & nombreBD & "].[dbo].Abonados a on t.EMPRESA = a.empresa and t.CLIENTE = a.codabonado  WHERE t.CLIENTE = @CLIENTE and t.Empresa = @Empresa  and a.CUPS <> '' AND FECHAMED >=@FECHADESDE AND FECHAMED <=@FECHAHASTA) as CCH_FACT  order by CCH_FACT.CLIENTE, CCH_FACT.CUPS, CCH_FACT.fechamed, CCH_FACT.Epoca DESC ", dbTM)
            ' A timeout of 0 lets the query run with no time limit.
            cmd.CommandTimeout = 0
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            ' Parameters created without values are filled inside the loops, so one command object
            ' is reused for every retailer and invoice.
            cmd.Parameters.Add("@CLIENTE", SqlDbType.NVarChar)
            cmd.Parameters.Add("@NumFactura", SqlDbType.Int)
            cmd.Parameters.Add("@COMERCIALIZADORA", SqlDbType.Int)
            cmd.Parameters.Add("@FechaDesde", SqlDbType.DateTime)
            cmd.Parameters.Add("@FechaHasta", SqlDbType.DateTime)


            Dim cmdFacturas As New SqlClient.SqlCommand("Select FechaLecturaAnt, FechaLectura from ReciboGrafico where empresa=@empresa and NumFactura=@NumeroFactura", db)
            cmdFacturas.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmdFacturas.Parameters.Add("@NumeroFactura", SqlDbType.Int)
            cmdFacturas.CommandTimeout = 0

            Dim daFacturas As SqlClient.SqlDataAdapter
            Dim dtFacturas As DataTable


            '-- Datos para cada Comercializadora
            Dim Data As SqlClient.SqlDataAdapter
            Dim dtDatosComercializadora As DataTable


            Dim FicheroF5D As String = ""
            Dim CodigoComer As String = ""
            Dim DistribuidoraF5D As String = getCodigoEmpresaDis()
            Dim writerF5D As IO.StreamWriter = Nothing
            Dim Fstream As IO.Stream = Nothing
            Dim BorradoFicherosF5D As String = ""   '--FICHEROS CORRECTOS DE F5D PARA PODER BORRARLOS LUEGO

            Dim indiceDisc As Integer

            ' The LINQ Group By gives each item the key Comercializadora and a Group holding that
            ' retailer's DatosF5D entries.
            Dim DatosF5DIndice = From e In DatosF5DIn
                                 Group By Comercializadora = e.Comercializadora Into Group

            For Each Comercializadora In DatosF5DIndice

                cmd.Parameters("@COMERCIALIZADORA").Value = Comercializadora.Comercializadora

                dtDatosComercializadora = New DataTable

                '-- Nombre del Fichero F5D
                Select Case Comercializadora.Comercializadora.ToString.Trim
                    ' A blank retailer code becomes "0000". Other codes are left-padded to four
                    ' characters, so 21 becomes "0021", and longer codes are kept whole.
                    Case ""
                        CodigoComer = "0000"
                    Case Else
                        CodigoComer = Comercializadora.Comercializadora.ToString.PadLeft(4, "0")
                End Select

                ' For example, distributor "0123" and retailer "0021" give "F5D_0123_0021_"
                ' followed by today's date in yyyyMMdd form.
                FicheroF5D = "F5D_" & DistribuidoraF5D & "_" & CodigoComer & "_" & Now.ToString("yyyyMMdd")

                ' getVersion stores a new version row on each call, so a second run on the same
                ' day produces extension .1, then .2, and so on.
                Dim Version As String = getVersion(FicheroF5D)

                If Not IO.Directory.Exists(AppPath(True) & "FicherosF5D\") Then
                    IO.Directory.CreateDirectory(AppPath(True) & "FicherosF5D\")
                End If

                '-- Preparamos el fichero para escribir datos
                BorradoFicherosF5D = AppPath(True) & "FicherosF5D\" & FicheroF5D & "." & Version
                ' File.Create replaces any existing file with the same name and version.
                Fstream = IO.File.Create(BorradoFicherosF5D)
                writerF5D = New IO.StreamWriter(Fstream, Encoding.ASCII)
                ' AutoFlush pushes each line to disk as soon as it is written.
                writerF5D.AutoFlush = True

                ' This inner handler closes the writer before rethrowing, so the file handle is
                ' released before the outer handler shows the message; the plain file is left
                ' uncompressed.
                Try
                For Each Cups In Comercializadora.Group

                    cmdFacturas.Parameters("@NumeroFactura").Value = Cups.NumeroFactura

                    daFacturas = New SqlClient.SqlDataAdapter(cmdFacturas)
                    dtFacturas = New DataTable
                    daFacturas.Fill(dtFacturas)

                    ' Expects ReciboGrafico to return a row for the invoice; with no row, indexing
                    ' row 0 throws and the whole run ends in the outer handler.
                    Dim FhDesdeLect As Date = dtFacturas(0)(0)
                    Dim FhHastaLect As Date = dtFacturas(0)(1)

                    ' The window is shifted forward. Previous reading at midnight of day D and
                    ' current reading at midnight of day E give D+1 01:00 through E+1 00:00, both
                    ' ends inclusive, which covers the hour-ending timestamps of days D+1 through
                    ' E.
                    FhDesdeLect = FhDesdeLect.AddDays(1).AddHours(1)
                    FhHastaLect = FhHastaLect.AddDays(1)

                    cmd.Parameters("@CLIENTE").Value = Cups.Cliente
                    cmd.Parameters("@FechaDesde").Value = FhDesdeLect
                    cmd.Parameters("@FechaHasta").Value = FhHastaLect
                    cmd.Parameters("@NumFactura").Value = Cups.NumeroFactura

                    Data = New SqlClient.SqlDataAdapter(cmd)
                    dtDatosComercializadora = New DataTable
                    Data.Fill(dtDatosComercializadora)


                    '-- Generamos los datos del fichero F5D
                    If Not IsNothing(dtDatosComercializadora) AndAlso
                        dtDatosComercializadora.Rows.Count > 0 Then
                        '-- escribimos
                        For Each rowDeF5D As DataRow In dtDatosComercializadora.Rows


                            ' Epoca "W" or "0" writes 0 in the third field, and any other value
                            ' writes 1.
                            If rowDeF5D("EPOCA").Equals("W") OrElse rowDeF5D("EPOCA").ToString = "0" Then
                                indiceDisc = 0
                            Else
                                indiceDisc = 1
                            End If


                            Try
                                ' Each line is CUPS; date as yyyy/MM/dd HH:mm; the Epoca flag;
                                ' incoming and outgoing active energy; the four reactive
                                ' quadrants; the first and second characters of Flags; the invoice
                                ' number; and a trailing semicolon. A Flags value shorter than two
                                ' characters makes Substring throw, and that row is dropped by the
                                ' handler below.
                                writerF5D.WriteLine(rowDeF5D("CUPS").ToString & ";" & Date.Parse(rowDeF5D("FechaMed")).ToString("yyyy/MM/dd HH:mm") & ";" & indiceDisc & ";" &
                                                    rowDeF5D("Activaeinc").ToString & ";" & rowDeF5D("activasinc").ToString & ";" &
rowDeF5D("reactiva1inc").ToString & ";" & rowDeF5D("reactiva2inc").ToString & ";" &
rowDeF5D("reactiva3inc").ToString & ";" & rowDeF5D("reactiva4inc").ToString & ";" &
rowDeF5D("indicadorobtencion").ToString.Substring(0, 1) & ";" &
rowDeF5D("indicadorobtencion").ToString.Substring(1, 1) & ";" &
rowDeF5D("NumFactura").ToString & ";")

                            Catch ex As Exception
                                ' A row that fails to format is skipped, and writing goes on with
                                ' the next row.
                                Dim i As Integer = 0
                            End Try
                        Next
                    End If
                Next
                Catch
                    writerF5D.Close()
                    Throw
                End Try

                ' The file must be closed before ComprimeFicheroBZ2 reopens it for reading. The
                ' call after this passes True, so the plain file is deleted once compressed.
                writerF5D.Close()
                writerF5D.Dispose()
                writerF5D = Nothing

                '--Comprimimos el fichero plano
                ComprimeFicheroBZ2(BorradoFicherosF5D, True) ' Borramos fichero plano

            Next

        Catch ex As Exception
            ' The error is shown and not rethrown, so the caller carries on normally.
            MessageBox.Show("GenerarFicherosF5D error: " & ex.Message, "Welnerio")
        End Try

    End Sub


#End Region

#Region "General"

    ''' <summary>
    ''' Reads NumEmpUniversal for the company and returns it as four digits, so 45 becomes "0045".
    ''' With no company row it returns an error text, which then ends up in the F5D file name. On an
    ''' exception it returns "0000".
    ''' </summary>
    Private Function getCodigoEmpresaDis() As String

        Try
            ''cargamos la distribuidora que estamos tratando
            Dim cmd As New SqlClient.SqlCommand("Select NumEmpUniversal from Empresa where codigoEmpresa = @Empresa", Datos.db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            Dim dtD As New DataTable
            da.Fill(dtD)
            If dtD.Rows.Count > 0 Then
                Return Format(Integer.Parse(dtD.Rows(0)(0).ToString), "0000")
            Else
                Return "ERROR_DISTRIBUIDORA_NO_ENCONTRADA"
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return "0000"
        End Try

    End Function

    ''' <summary>
    ''' Opens dbTM if needed and reads the versions stored for this company and file name, highest
    ''' first. It then inserts and returns the highest plus one; with no prior row it inserts and
    ''' returns "0". For example, stored versions 0 and 1 lead to inserting and returning 2. The row
    ''' is stored even if the file is never written, and any error returns "0".
    ''' </summary>
    Private Function getVersion(ByVal fichero As String) As String

        Try

            If dbTM.State <> ConnectionState.Open Then dbTM.Open()
            '--OBTENEMOS LA VERSION DEL FICHERO DE FACTURAS 
            Dim sql As String = "select * from VersionFichero where Empresa = @empresa and Fichero = @fichero order by Version desc"
            Dim cmd As New SqlClient.SqlCommand(sql, dbTM)
            cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@fichero", SqlDbType.NVarChar).Value = fichero
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            Dim dt As New DataTable
            da.Fill(dt)

            If dt.Rows.Count > 0 Then
                '--actualizamos version
                Dim texto As Object = "Insert into VersionFichero values(@empresa, @fichero, " & dt.Rows(0)("Version") + 1 & ")"
                cmd.CommandText = texto
                cmd.ExecuteNonQuery()

                Return dt.Rows(0)("Version") + 1

            Else
                '--insertamos version
                Dim texto As Object = "Insert into VersionFichero values(@empresa, @fichero, 0)"
                cmd.CommandText = texto

                cmd.ExecuteNonQuery()

                Return "0"
            End If

        Catch ex As Exception
            MessageBox.Show("GetVersion Error: " & ex.Message, "Welnerio")
            Return "0"
        End Try

    End Function

    ''' <summary>
    ''' Filters the shared dvPerfiles by the AÑO, MES and DIA columns and returns True when any row
    ''' matches. With Iniciales True it returns False without filtering. The filter stays set on the
    ''' view afterwards. If CargarPerfiles has not run, the exception is shown and False is
    ''' returned.
    ''' </summary>
    Public Function HayPerfiles(ByVal Fecha As Date, Optional ByVal Iniciales As Boolean = False) As Boolean
        Dim bResultado As Boolean = False
        Try
            If Not Iniciales Then
                dvPerfiles.RowFilter = "AÑO=" & Fecha.Year & " AND MES=" & Fecha.Month & " AND DIA=" & Fecha.Day
                If dvPerfiles.ToTable.Rows.Count > 0 Then bResultado = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
        Return bResultado
    End Function
    ''' <summary>
    ''' Replaces dvPerfiles with a new view over every PERFILESREE row of the company, which later
    ''' HayPerfiles calls filter.
    ''' </summary>
    Public Sub CargarPerfiles()
        Try
            Dim cmd As New SqlClient.SqlCommand("SELECT * FROM PERFILESREE WHERE EMPRESA=@EMPRESA", db)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            Dim dtPerfilesReeMaternal As New DataTable()
            da.Fill(dtPerfilesReeMaternal)
            dvPerfiles = New DataView(dtPerfilesReeMaternal)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' Fills receipt row i with the payer's IBAN, BIC and identity data, optionally computes the
    ''' remittance date, and generates a mandate identifier when none exists. On Error with Resume
    ''' Next shows each error and continues with the following statement.
    ''' </summary>
    Public Sub GrabarDatosSEPA(dtRecibo As DataTable, DiaPago As Boolean, i As Integer)
        ''''  GRABA EN EL COMERCIALIZADOR LOS DATOS DEL SEPA PARA EL DOCUMENTO
        On Error GoTo Mal

        'OBTENER IBAN
        Dim cmd As New SqlClient.SqlCommand("Select Iban,CodigoBic,First,IdentificadoSepa,NombrePagador,DniPagador,FechaModificacionBanco,cups,DiaPago from Abonados where empresa=@Empresa and CodAbonado=@Cliente", Datos.db)
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
        cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = dtRecibo.Rows(i).Item("codigo_cliente")
        Dim da As New SqlClient.SqlDataAdapter(cmd)
        Dim DatosSEPA As New DataTable
        da.Fill(DatosSEPA)
        If DatosSEPA.Rows.Count = 0 Then
            'DEVOLUCION, NO ESTA EN ABONADOS,
            cmd.CommandText = ("Select Iban,CodigoBic,'' as First,'' as IdentificadoSepa,NombrePagador,DniPagador,'' as FechaModificacionBanco, '' as cups,0 as DiaPago from TablaClientes where [cli-emp]=@empresa and [cli-cli]=@cliente")
            da = New SqlClient.SqlDataAdapter(cmd)
            DatosSEPA = New DataTable
            da.Fill(DatosSEPA)
        End If
        If DatosSEPA.Rows.Count <> 0 Then

            If DiaPago Then
                '''''''''''''''''''''''si pongo dia de pago,según enero, es 17 febrero, 
                If Not DatosSEPA.Rows(0)("DiaPago") Is DBNull.Value Then
                    If DatosSEPA.Rows(0)("DiaPago") <> 0 Then
                        '''''''''''si la fecha de emision del recibo<siguientemes+diapgo, se pone el dia de pago del siguientemes
                        'en otro caso lo que tenga configurado cada uno
                        Dim strFecha As String
                        Dim mes As Long
                        Dim Ano As Long

                        ' For example, with DiaPago 15, an invoice dated the 20th gets the 15th of
                        ' the following month, and one dated the 10th gets the 15th of the same
                        ' month. December rolls over to January of the next year.
                        If Date.Parse(dtRecibo.Rows(i).Item("Fecha_Factura")).Day > DatosSEPA.Rows(0)("DiaPago") Then
                            '''''ponemos siguiente mes
                            mes = Month(dtRecibo.Rows(i).Item("Fecha_Factura")) + 1
                            Ano = Year(dtRecibo.Rows(i).Item("Fecha_Factura"))
                            If mes = 13 Then
                                mes = 1
                                Ano = Ano + 1
                            End If

                            ' The date is built as text in dd/MM/yyyy form and checked with
                            ' IsDate, which depends on the current culture.
                            strFecha = Format(DatosSEPA.Rows(0)("DiaPago"), "00") & "/" & Format(mes, "00") & "/" & Format(Ano, "0000")
                        Else
                            '''''ponemos mismo mes
                            mes = Month(dtRecibo.Rows(i).Item("Fecha_Factura"))
                            Ano = Year(dtRecibo.Rows(i).Item("Fecha_Factura"))
                            strFecha = Format(DatosSEPA.Rows(0)("DiaPago"), "00") & "/" & Format(mes, "00") & "/" & Format(Ano, "0000")

                        End If
                        ' A day that does not exist in the month moves the date forward a month at
                        ' a time. DiaPago 31 in April tries 31/05, and DiaPago 30 in February
                        ' gives 30/03.
                        While Not IsDate(strFecha)
                            'INCREMENTAR MES SEGUN SE DE LA VUELTA SI ENTRA AQUI PORQUE NO ES FECHA
                            mes = mes + 1
                            If mes = 13 Then
                                mes = 1
                                Ano = Ano + 1
                            End If
                            strFecha = Format(DatosSEPA.Rows(0)("DiaPago"), "00") & "/" & Format(mes, "00") & "/" & Format(Ano, "0000")
                        End While
                        ' FechaARemesar receives the text date, not a Date value.
                        dtRecibo.Rows(i).Item("FechaARemesar") = strFecha
                    End If
                End If
            End If
            ''AÑADIMOS SI SE GUARDA EN EL COMERCIALIZADOR 
            dtRecibo.Rows(i).Item("Iban") = DatosSEPA.Rows(0)("Iban")
            ' When an IBAN is present, characters 5–8 are taken as the bank code, 9–12 as the
            ' branch and the last 20 as the account key. With a 24-character Spanish IBAN those
            ' last 20 are the domestic account number.
            If Not DatosSEPA.Rows(0)("Iban") Is DBNull.Value Then
                If DatosSEPA.Rows(0)("Iban") <> "" Then
                    dtRecibo.Rows(i).Item("Codigo_Banco_Domiciliado") = Mid(DatosSEPA.Rows(0)("iban"), 5, 4)
                    dtRecibo.Rows(i).Item("Codigo_Sucursal_Domiciliado") = Mid(DatosSEPA.Rows(0)("iban"), 9, 4)
                    dtRecibo.Rows(i).Item("Clave_Oficial_Bancaria") = Right(DatosSEPA.Rows(0)("iban"), 20)
                End If
            End If

            dtRecibo.Rows(i).Item("CodigoBic") = DatosSEPA.Rows(0)("CodigoBic")
            dtRecibo.Rows(i).Item("First") = DatosSEPA.Rows(0)("First")
            dtRecibo.Rows(i).Item("IdentificadoSepa") = DatosSEPA.Rows(0)("IdentificadoSepa")
            dtRecibo.Rows(i).Item("NombrePagador") = DatosSEPA.Rows(0)("NombrePagador")
            dtRecibo.Rows(i).Item("DNIPagador") = DatosSEPA.Rows(0)("DNIPagador")

            ' A null identifier is turned into "" so the comparison below cannot fail on DBNull.
            If dtRecibo.Rows(i).Item("IdentificadoSepa") Is DBNull.Value Then dtRecibo.Rows(i).Item("IdentificadoSepa") = ""

            If dtRecibo.Rows(i).Item("IdentificadoSepa") = "" Then
                '''generar IDENTIFICADOR DEL MANDATO ''''
                Dim ide As String = New String(Chr(0), 35)
                ' MandatarioSEPA queries the Empresa table again on every call.
                Select Case MandatarioSEPA()
                    Case "CF"
                        ' En este caso consistirá en el código del cliente completado con ceros a la izquierda hasta los 10 dígitos seguido de la fecha en que se firma el mandato
                        Dim fechafirma As String
                        If Not DatosSEPA.Rows(0)("FechaModificacionBanco") Is DBNull.Value Then
                            fechafirma = Format(DatosSEPA.Rows(0)("FechaModificacionBanco"), "ddMMyyyy")
                        Else
                            fechafirma = "01072009" 'fecha de inicio de la SEPA
                        End If
                        ' CF pads the client code to ten digits and appends the signing date as
                        ' ddMMyyyy, or the fixed fallback when none is stored. Client 1234 gives
                        ' "0000001234" followed by eight date digits.
                        ide = Format(dtRecibo.Rows(i).Item("codigo_cliente"), "0000000000") & fechafirma
                    Case "CU"
                        ' En el caso de ser el cups se tomarán los cuatro digitos de la distribuidora seguidos de los 8 primeros digitos de la derecha de numero de cups seguido de la fecha de firma del mandato
                        Dim fechafirma As String
                        ' CU takes CUPS characters 3–6, then the last 8 of characters 7–18, then
                        ' the date or eight zeros. "ES0021000000123456AB" gives "0021" and
                        ' "00123456", so "002100123456" plus the date.
                        ide = Mid(DatosSEPA.Rows(0)("Cups"), 3, 4)
                        ide = Trim(ide) & Right(Mid(DatosSEPA.Rows(0)("Cups"), 7, 12), 8)
                        If Not DatosSEPA.Rows(0)("FechaModificacionBanco") Is DBNull.Value Then
                            fechafirma = Format(DatosSEPA.Rows(0)("FechaModificacionBanco"), "ddMMyyyy")
                        Else
                            fechafirma = "00000000"
                        End If
                        ide = Trim(ide) & fechafirma
                    Case "CL"
                        ' En el caso del codigo de cliente
                        ide = Format(dtRecibo.Rows(i).Item("codigo_cliente"), "000000000000")

                End Select

                dtRecibo.Rows(i).Item("identificadosepa") = ide
            End If

        End If

        Exit Sub
Mal:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes the whole table to TraspasoAbonados.csv under AppPath(False), replacing any earlier
    ''' file, through Rfc4180WriterCV with True passed as its third argument.
    ''' </summary>
    Public Sub CSVLineasAbonados(ByVal tabla As DataTable, ByVal indiceCol As Integer)
        ' Creamos el csv
        Using writer = New IO.StreamWriter(AppPath(False) & "\TraspasoAbonados.csv")
            ' Escribimos los Datos del Grid en el fichero
            Rfc4180WriterCV.WriteDataTable(tabla, writer, True)
        End Using
    End Sub

    ''' <summary>
    ''' Returns the company's textoremesasepa text. It returns "" when no row has a non-null value
    ''' and "0000" after an exception.
    ''' </summary>
    Public Function textoremesaxml() As String

        Try

            ''cargamos la distribuidora que estamos tratando
            Dim cmd As New SqlClient.SqlCommand("Select textoremesasepa from Empresa where codigoEmpresa = @Empresa and textoremesasepa is not null", Datos.db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa

            Dim da As New SqlClient.SqlDataAdapter(cmd)
            Dim dtD As New DataTable
            da.Fill(dtD)
            If dtD.Rows.Count > 0 Then


                Return dtD.Rows(0)(0).ToString

            Else

                Return ""
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return "0000"
        End Try

    End Function

    ''' <summary>
    ''' The timestamp in the name runs down to the second, so two calls in the same second target
    ''' the same file.
    ''' </summary>
    Public Sub ExcelLineas(ByVal tabla As DataTable, ByVal indiceCol As Integer)

        Dim NombreTemporal As String = AppPath(True) & "tmpExcelIE" & Format(Now, "yyyyMMddHHmmss") & ".xlsx"
        ExcelDataTable(tabla, NombreTemporal, True)
    End Sub

    ''' <summary>
    ''' Returns the company's mandate code, which GrabarDatosSEPA switches on, or "" when the row or
    ''' value is missing. The result is assigned through the function name, and errors are shown
    ''' before execution resumes.
    ''' </summary>
    Public Function MandatarioSEPA() As String
        On Error GoTo Mal
        Dim cmd As New SqlClient.SqlCommand("Select MandatarioSEPA from empresa where codigoempresa=@Empresa", Datos.db)
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
        Dim da As New SqlClient.SqlDataAdapter(cmd)
        Dim DatosSEPA As New DataTable
        da.Fill(DatosSEPA)
        If DatosSEPA.Rows.Count <> 0 Then
            If DatosSEPA.Rows(0)("MandatarioSEPA") IsNot DBNull.Value Then
                MandatarioSEPA = DatosSEPA.Rows(0)("MandatarioSEPA")

            Else

                MandatarioSEPA = ""

            End If

        Else
            MandatarioSEPA = ""
        End If
        Exit Function
Mal:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Writes FileName plus ".bz2" next to the source, overwriting any existing one. Compress is
    ''' called with isStreamOwner False, so both streams are released here. The source is deleted
    ''' only when BorraFichero is True and no exception occurred first.
    ''' </summary>
    Private Sub ComprimeFicheroBZ2(ByVal FileName As String, BorraFichero As Boolean)

        Try

            Dim inStream As System.IO.FileStream = IO.File.OpenRead(FileName)
            Dim outStream As System.IO.FileStream = IO.File.Create(FileName & ".bz2")
            BZip2.Compress(inStream, outStream, False, 4026)
            outStream.Flush()
            inStream.Flush()

            outStream.Dispose()
            inStream.Dispose()

            outStream.Close()
            inStream.Close()

            If BorraFichero Then
                IO.File.Delete(FileName)
            End If

        Catch ex As Exception
            MessageBox.Show("Error comprimiendo ficheros: " & ex.Message, "Welnerio")
        End Try


    End Sub


#End Region

End Module
