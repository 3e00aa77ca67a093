' Writes the utilities extension of an electronic invoice as nested XML elements on a writer
' supplied by the caller. It takes its data from the first rows of dtFact and dtAbonados, which
' must already be loaded, and from tables it queries over Datos.db. CrearExtensiones fills dtPeaje
' first and then uses that row to fill dtDist. It then emits, in this order, supply data, meter
' measures, consumption breakdowns, price breakdowns with totals and a consumption history. The
' variables sql, cmd, da, fecha and strFecha are reused as scratch for every query and date.
' Failures are not thrown but set errorGen, which the caller has to check before using the written
' XML.
Imports System.Data.SqlClient
Imports System.Xml
Imports MySql.Data.MySqlClient
Imports System.Security.Cryptography.X509Certificates
Imports System.Runtime
Imports System.Security.Cryptography

Partial Public Class FacturaE

#Region "Métodos"

    ''' <summary>
    ''' Appends one utilities:UtilitiesExtension element at the writer's current position, so the
    ''' caller must already have opened the parent element. When the postal code or the town is
    ''' missing, or when any step throws, the method returns with errorGen set and the extension
    ''' possibly half-written. Otherwise errorGen is left as it was. Decimals are written with a
    ''' point whatever the current culture uses, and dates are written as year-month-day with a
    ''' literal T before the time.
    ''' </summary>
    Private Sub CrearExtensiones(ByRef XMLW As System.Xml.XmlTextWriter)
        Try
            ' Loads the toll row for this invoice. Every later dtPeaje(0) read takes the first row
            ' this query adds.
            sql = "SELECT * FROM FacturaPeaje WHERE Empresa=@Empresa AND Año=@Año AND Mes=@Mes" & _
                " AND CodAbonado=@CodAbonado AND NumFactura=@NumFactura"

            ' cmd and da are reassigned for each query, so after the method they hold only the
            ' last command built.
            cmd = New SqlClient.SqlCommand(sql, Datos.db)
            ' A timeout of 0 lets ADO.NET wait without limit. Every command below uses the same
            ' setting.
            cmd.CommandTimeout = 0
            ' All keys are bound as Int parameters, so the year, reading month, subscriber code
            ' and invoice number taken from dtFact(0) must convert to whole numbers.
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cmd.Parameters.Add("@Año", SqlDbType.Int).Value = dtFact(0)("AñoLectura")
            cmd.Parameters.Add("@Mes", SqlDbType.Int).Value = dtFact(0)("BimLectura")
            cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = dtFact(0)("CodAbonado")
            cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = dtFact(0)("NumFactura")
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtPeaje)

            ' This query must run after the toll query, because the distributor code comes from
            ' the EmpCualificadoPeaje column of dtPeaje's first row.
            sql = "SELECT * FROM EmpresasDistribuidoras WHERE Empresa=@Empresa AND Codigo=@Codigo"

            cmd = New SqlClient.SqlCommand(sql, Datos.db)
            cmd.CommandTimeout = 0
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cmd.Parameters.Add("@Codigo", SqlDbType.Int).Value = dtPeaje(0)("EmpCualificadoPeaje")
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtDist)


            ' The prefix is declared on this element through an explicit xmlns attribute, and the
            ' child elements are written without any prefix.
            XMLW.WriteStartElement("utilities:UtilitiesExtension")
            XMLW.WriteAttributeString("xmlns:utilities", "http://www.facturae.es/Facturae/Extensions/Utilities")
            XMLW.WriteStartElement("Version") : XMLW.WriteString("1.0") : XMLW.WriteEndElement()
            XMLW.WriteStartElement("DatosDelSuministro")
            XMLW.WriteStartElement("CUPS") : XMLW.WriteString(dtFact(0)("CUPS")) : XMLW.WriteEndElement()
            XMLW.WriteStartElement("DireccionSuministro")
            XMLW.WriteStartElement("Direccion")
            ' Joins the street parts that are not null, each followed by a space. For example,
            ' street Mayor, number 5, a null extension and amplification 2B give "Mayor 5 2B ",
            ' with the trailing space kept in the element.
            Dim strDir As String = ""
            If dtFact(0)("NombreCalle") IsNot DBNull.Value Then
                strDir = strDir & dtFact(0)("NombreCalle").ToString & " "
            End If
            If dtFact(0)("NumDomicilio") IsNot DBNull.Value Then
                strDir = strDir & dtFact(0)("NumDomicilio").ToString & " "
            End If
            If dtFact(0)("Extnumerodomici1") IsNot DBNull.Value Then
                strDir = strDir & dtFact(0)("Extnumerodomici1").ToString & " "
            End If
            If dtFact(0)("AmpExtension1") IsNot DBNull.Value Then
                strDir = strDir & dtFact(0)("AmpExtension1").ToString & " "
            End If
            XMLW.WriteString(strDir)
            XMLW.WriteEndElement() 'Direccion
            XMLW.WriteStartElement("CodigoPostal")
            ' The postal code is mandatory. When it is null the method sets errorGen and returns
            ' at once, with Direccion closed but CodigoPostal and every enclosing element still
            ' open.
            If dtFact(0)("CodPostal1") IsNot DBNull.Value Then
                XMLW.WriteString(dtFact(0)("CodPostal1"))
            Else
                errorGen = True
                Exit Sub
            End If
            ' The town query is built here but runs only after CodigoPostal is closed. Its city
            ' code comes from dtFact(0), while the fallback below reads dtAbonados(0).
            sql = "SELECT [texto-ciudad] FROM Ciudades WHERE Codigo=@Codigo"

            cmd = New SqlClient.SqlCommand(sql, Datos.db)
            cmd.CommandTimeout = 0
            cmd.Parameters.Add("@Codigo", SqlDbType.Int).Value = dtFact(0)("Ciudad")
            XMLW.WriteEndElement() 'CodigoPostal
            XMLW.WriteStartElement("Poblacion")
            Dim resC As Object = cmd.ExecuteScalar
            ' Uses the name from Ciudades when the lookup returns a non-null value, and otherwise
            ' falls back to the subscriber's own Ciudad column. Only when that is also null does
            ' the method flag errorGen and stop.
            If resC IsNot Nothing AndAlso resC IsNot DBNull.Value Then
                XMLW.WriteString(cmd.ExecuteScalar)
            Else
                If dtAbonados(0)("Ciudad") IsNot DBNull.Value Then
                    XMLW.WriteString(dtAbonados(0)("Ciudad"))
                Else
                    errorGen = True
                    Exit Sub
                End If
            End If
            XMLW.WriteEndElement() 'Población ok
            XMLW.WriteStartElement("Provincia")
            ' The province is resolved by joining the city to TablaProvincias, using the same city
            ' code as the town lookup.
            sql = "SELECT TP.[prov-nom] FROM TablaProvincias TP inner join Ciudades C ON" & _
                " TP.[prov-cod]=C.Provincia WHERE C.Codigo=@Codigo"

            cmd = New SqlClient.SqlCommand(sql, Datos.db)
            cmd.CommandTimeout = 0
            cmd.Parameters.Add("@Codigo", SqlDbType.Int).Value = dtFact(0)("Ciudad")
            Dim resL As Object = cmd.ExecuteScalar
            If resL IsNot Nothing AndAlso resL IsNot DBNull.Value Then
                XMLW.WriteString(resL)
            Else
                ' A missing province does not set errorGen. The user sees a modal message box, the
                ' element gets the fixed text "No determinado", and generation carries on.
                MessageBox.Show("La correlación entre la dirección de facturación y la provincia" & _
                                " a la que pertenece es incorrecta. Revise los mantenimientos de" & _
                                " las tablas ciudades y provincias.", "Welnerio")

                XMLW.WriteString("No determinado")
            End If

            XMLW.WriteEndElement() 'Provincia ok
            XMLW.WriteStartElement("Pais")
            ' The country is fixed to the three-letter code ESP for every supply address.
            XMLW.WriteString("ESP")
            XMLW.WriteEndElement() 'ok
            XMLW.WriteEndElement() 'Dirección Suministro

            XMLW.WriteStartElement("Contrato")
            ' RefContratoEmpresa is optional and is omitted when the subscriber has no external
            ' reference. ReferenciaPropiaCliente is always written, from the subscriber code.
            If dtAbonados(0)("Referenciaext1") IsNot DBNull.Value Then
                XMLW.WriteStartElement("RefContratoEmpresa")
                XMLW.WriteString(dtAbonados(0)("Referenciaext1"))
                XMLW.WriteEndElement() 'RefContratoEmpresa
            End If
            XMLW.WriteStartElement("ReferenciaPropiaCliente")
            XMLW.WriteString(dtAbonados(0)("CodAbonado"))
            XMLW.WriteEndElement() 'ReferenciaPropiaCliente

            XMLW.WriteEndElement() 'Contrato

            'Potencias o caudales
            XMLW.WriteStartElement("PotenciasCaudales")

            ' Walks the six contracted power columns Pot1 to Pot6 and writes only the non-zero
            ' ones. For example, Pot1 = 3.45 with Pot2 to Pot6 = 0 produces a single
            ' PotenciaCaudal with Tipo Pot1.
            For x As Integer = 1 To 6
                If dtAbonados(0)("Pot" & x) <> 0 Then
                    XMLW.WriteStartElement("PotenciaCaudal")
                    XMLW.WriteStartElement("Tipo")
                    XMLW.WriteString("Pot" & x)
                    XMLW.WriteEndElement()

                    XMLW.WriteStartElement("Valor")
                    ' The value goes through its text form and Double.Parse with the current
                    ' culture. It is then formatted with four decimals and any decimal comma is
                    ' turned into a point, so 3.45 becomes "3,4500" and is written as "3.4500".
                    XMLW.WriteString(Double.Parse(dtAbonados(0)("Pot" & x)).ToString("F04").Replace(",", "."))
                    XMLW.WriteEndElement()
                    XMLW.WriteStartElement("UnidadMedida")
                    XMLW.WriteString("kW")
                    XMLW.WriteEndElement()
                    XMLW.WriteEndElement()
                End If
            Next
            XMLW.WriteEndElement() 'PotenciasCaudales

            'Distribuidora
            If dtDist.Rows.Count Then
                XMLW.WriteStartElement("Distribuidora")
                Dim strNom As String = dtDist(0)("Nombre").ToString
                ' Names longer than 30 characters are cut to their first 30; shorter names pass
                ' unchanged.
                If strNom.Length > 30 Then
                    strNom = strNom.Substring(0, 30)
                End If
                XMLW.WriteString(strNom)
                XMLW.WriteEndElement() 'Distribuidora
            End If

            'Tarifa
            XMLW.WriteStartElement("Tarifa")
            XMLW.WriteStartElement("CodigoTarifa")
            Dim strTar As String = dtFact(0)("NombreTarifa").ToString
            ' The tariff name is cut to 10 characters, so a 12-character name keeps only its first
            ' 10.
            If strTar.Length > 10 Then
                strTar = strTar.Substring(0, 10)
            End If
            XMLW.WriteString(strTar)
            XMLW.WriteEndElement()
            XMLW.WriteEndElement() 'Tarifa

            XMLW.WriteEndElement() 'DatosDelSuministro

            'Medidas sobre equipos
            XMLW.WriteStartElement("UtilitiesMedida")

            XMLW.WriteStartElement("MedidasSobreEquipo")
            ' Writes one MedidaSobreEquipo for each of the six active periods, even when both
            ' readings are null. In that case both readings become 0 and the consumption is zero.
            For x As Integer = 1 To 6
                Dim lecturaPA As Double, lecturaPF As Double

                ' Null readings count as 0. Other values go through their text form and are parsed
                ' with the current culture.
                lecturaPA = If(dtPeaje(0)("LecturaP" & x & "Ant") Is DBNull.Value, 0, _
                                Double.Parse(dtPeaje(0)("LecturaP" & x & "Ant")))
                lecturaPF = If(dtPeaje(0)("LecturaP" & x & "Act") Is DBNull.Value, 0, _
                                Double.Parse(dtPeaje(0)("LecturaP" & x & "Act")))

                XMLW.WriteStartElement("MedidaSobreEquipo")
                XMLW.WriteStartElement("TipoMedida")
                XMLW.WriteString("Periodo" & x)
                XMLW.WriteEndElement() 'TipoMedida
                XMLW.WriteStartElement("NumeroSerie")
                ' The meter serial is queried again for each period with the same subscriber code.
                ' ExecuteScalar gives the NUMERO of the first row returned, so every period
                ' carries the same serial.
                sql = "SELECT NUMERO FROM Contadores WHERE ABONADO=@CodAbonado"

                cmd = New SqlClient.SqlCommand(sql, Datos.db)
                cmd.CommandTimeout = 0
                cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = dtAbonados(0)("CodAbonado")
                XMLW.WriteString(cmd.ExecuteScalar)
                XMLW.WriteEndElement() 'Numero de Serie
                XMLW.WriteStartElement("LecturaDesde")
                ' ToString("F") uses the culture's default number of decimals and no group
                ' separators, so replacing the comma only changes a decimal comma. With two
                ' decimals, 1300 becomes "1300.00".
                XMLW.WriteString(lecturaPA.ToString("F").Replace(",", "."))
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("FechaHoraDesde")
                ' Desde and Hasta are the invoice's previous and current reading dates, the same
                ' for all six periods. They are parsed with the current culture before being
                ' reformatted.
                fecha = DateTime.Parse(dtFact(0)("FechaLecturaAnt"))
                strFecha = fecha.ToString("yyyy-MM-ddTHH:mm:ss")
                XMLW.WriteString(strFecha)
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("LecturaHasta")
                XMLW.WriteString(lecturaPF.ToString("F").Replace(",", "."))
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("FechaHoraHasta")
                fecha = DateTime.Parse(dtFact(0)("FechaLectura"))
                strFecha = fecha.ToString("yyyy-MM-ddTHH:mm:ss")
                XMLW.WriteString(strFecha)
                XMLW.WriteEndElement()
                ' The two reading-type signals are optional. Each is written only when it is not
                ' null, current before previous, with the same values repeated in every period.
                If dtFact(0)("SeñalActual") IsNot DBNull.Value Then
                    XMLW.WriteStartElement("TipoDeLecturaActual")
                    XMLW.WriteString(dtFact(0)("SeñalActual"))
                    XMLW.WriteEndElement() 'TipoLectura
                End If
                If dtFact(0)("SeñalAnterior") IsNot DBNull.Value Then
                    XMLW.WriteStartElement("TipoDeLecturaAnterior")
                    XMLW.WriteString(dtFact(0)("SeñalAnterior"))
                    XMLW.WriteEndElement() 'TipoLectura
                End If
                XMLW.WriteStartElement("ConsumoCalculado")
                ' The consumption is the current reading minus the previous one, taken from
                ' lecturaPF and lecturaPA. For example, 1520.5 - 1300
                ' gives "220.50" with a two-decimal "F".
                Dim consumoC As Double = lecturaPF - _
                   lecturaPA
                XMLW.WriteString(consumoC.ToString("F").Replace(",", "."))
                XMLW.WriteEndElement() 'Consumo Calculado

                XMLW.WriteEndElement()
            Next

            ' Reactive measures use the same layout but are written only when the previous reading
            ' is below the current one. Two null readings become 0 and 0, the test fails and the
            ' period is left out; so is any period whose reading stayed equal or fell.
            For x As Integer = 1 To 6
                Dim lecturaPA As Double
                If dtPeaje(0)("LecturaReacP" & x & "Ant") Is DBNull.Value Then
                    lecturaPA = 0
                Else
                    lecturaPA = Double.Parse(dtPeaje(0)("LecturaReacP" & x & "Ant"))
                End If

                Dim lecturaPF As Double
                If dtPeaje(0)("LecturaReacP" & x & "Act") Is DBNull.Value Then
                    lecturaPF = 0
                Else
                    lecturaPF = Double.Parse(dtPeaje(0)("LecturaReacP" & x & "Act"))
                End If
                If lecturaPA < lecturaPF Then
                    XMLW.WriteStartElement("MedidaSobreEquipo")
                    XMLW.WriteStartElement("TipoMedida")
                    ' Unlike the active loop, this Tipo contains spaces, giving for instance
                    ' "Periodo 2 Reactiva" rather than the "Periodo2" form.
                    XMLW.WriteString("Periodo " & x & " Reactiva")
                    XMLW.WriteEndElement() 'TipoMedida
                    XMLW.WriteStartElement("NumeroSerie")
                    sql = "SELECT NUMERO FROM Contadores WHERE ABONADO=@CodAbonado"

                    cmd = New SqlClient.SqlCommand(sql, Datos.db)
                    cmd.CommandTimeout = 0
                    cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = dtAbonados(0)("CodAbonado")
                    XMLW.WriteString(cmd.ExecuteScalar)
                    XMLW.WriteEndElement() 'Numero de Serie
                    XMLW.WriteStartElement("LecturaDesde")
                    XMLW.WriteString(lecturaPA.ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement()
                    XMLW.WriteStartElement("FechaHoraDesde")
                    fecha = DateTime.Parse(dtFact(0)("FechaLecturaAnt"))
                    strFecha = fecha.ToString("yyyy-MM-ddTHH:mm:ss")
                    XMLW.WriteString(strFecha)
                    XMLW.WriteEndElement()
                    XMLW.WriteStartElement("LecturaHasta")
                    XMLW.WriteString(lecturaPF.ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement()
                    XMLW.WriteStartElement("FechaHoraHasta")
                    fecha = DateTime.Parse(dtFact(0)("FechaLectura"))
                    strFecha = fecha.ToString("yyyy-MM-ddTHH:mm:ss")
                    XMLW.WriteString(strFecha)
                    XMLW.WriteEndElement()
                    If dtFact(0)("SeñalActual") IsNot DBNull.Value Then
                        XMLW.WriteStartElement("TipoDeLecturaActual")
                        XMLW.WriteString(dtFact(0)("SeñalActual"))
                        XMLW.WriteEndElement() 'TipoLectura
                    End If
                    If dtFact(0)("SeñalAnterior") IsNot DBNull.Value Then
                        XMLW.WriteStartElement("TipoDeLecturaAnterior")
                        XMLW.WriteString(dtFact(0)("SeñalAnterior"))
                        XMLW.WriteEndElement() 'TipoLectura
                    End If
                    XMLW.WriteStartElement("ConsumoCalculado")
                    ' Because of the check above, this difference is always positive; for example,
                    ' 480 - 120 writes "360.00".
                    Dim consumoC As Double = lecturaPF - _
                       lecturaPA
                    XMLW.WriteString(consumoC.ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement() 'Consumo Calculado

                    XMLW.WriteEndElement()
                End If

            Next
            XMLW.WriteEndElement() 'MedidasSobreEquipo
            XMLW.WriteEndElement() 'UtilitiesMedida

            'Desgloses de consumo
            XMLW.WriteStartElement("UtilitiesDesgloseConsumos")
            XMLW.WriteStartElement("DesglosesConsumos")
            ' All six active periods are always listed. Only the values that are null are left
            ' out.
            For x As Integer = 1 To 6

                XMLW.WriteStartElement("DesgloseConsumos")
                XMLW.WriteStartElement("Tipo")
                XMLW.WriteString("Periodo " & x & " Activa")
                XMLW.WriteEndElement()
                ' ConsumoLeido carries the current cumulative reading. ConsumoCalculado carries
                ' the period's stored consumption column, not a difference worked out here.
                If dtPeaje(0)("LecturaP" & x & "Act") IsNot DBNull.Value Then
                    XMLW.WriteStartElement("ConsumoLeido")
                    XMLW.WriteString(Double.Parse(dtPeaje(0)("LecturaP" & x & "Act")).ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement() 'ConsumoLeido
                End If
                If dtPeaje(0)("ConsumoP" & x) IsNot DBNull.Value Then
                    XMLW.WriteStartElement("ConsumoCalculado")
                    XMLW.WriteString(Double.Parse(dtPeaje(0)("ConsumoP" & x)).ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement() 'ConsumoCalculado
                End If
                XMLW.WriteStartElement("UnidadMedida")
                XMLW.WriteString("kWh")
                XMLW.WriteEndElement() 'UnidadMedida
                XMLW.WriteEndElement() 'DesgloseConsumo
            Next
            ' Reactive breakdowns follow the same rule for all six periods, reading the
            ' LecturaReacP and ConsumoReacP columns with the unit kWArh.
            For x As Integer = 1 To 6
                XMLW.WriteStartElement("DesgloseConsumos")
                XMLW.WriteStartElement("Tipo")
                XMLW.WriteString("Periodo " & x & " Reactiva")
                XMLW.WriteEndElement()
                If dtPeaje(0)("LecturaReacP" & x & "Act") IsNot DBNull.Value Then
                    XMLW.WriteStartElement("ConsumoLeido")
                    XMLW.WriteString(Double.Parse(dtPeaje(0)("LecturaReacP" & x & "Act")).ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement() 'ConsumoLeido
                End If

                If dtPeaje(0)("ConsumoReacP" & x) IsNot DBNull.Value Then
                    XMLW.WriteStartElement("ConsumoCalculado")
                    XMLW.WriteString(Double.Parse(dtPeaje(0)("ConsumoReacP" & x)).ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement() 'ConsumoCalculado
                End If
                XMLW.WriteStartElement("UnidadMedida")
                XMLW.WriteString("kWArh")
                XMLW.WriteEndElement() 'UnidadMedida
                XMLW.WriteEndElement() 'DesgloseConsumo
            Next
            ' Maximeter rows have no ConsumoLeido. The LecturaMaxP value, when present, is written
            ' as ConsumoCalculado in kW.
            For x As Integer = 1 To 6
                XMLW.WriteStartElement("DesgloseConsumos")
                XMLW.WriteStartElement("Tipo")
                XMLW.WriteString("Periodo " & x & " Maxímetro")
                XMLW.WriteEndElement()

                If dtPeaje(0)("LecturaMaxP" & x) IsNot DBNull.Value Then
                    XMLW.WriteStartElement("ConsumoCalculado")
                    XMLW.WriteString(Double.Parse(dtPeaje(0)("LecturaMaxP" & x)).ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement() 'ConsumoCalculado
                End If
                XMLW.WriteStartElement("UnidadMedida")
                XMLW.WriteString("kW")
                XMLW.WriteEndElement() 'UnidadMedida
                XMLW.WriteEndElement() 'DesgloseConsumo
            Next
            XMLW.WriteEndElement() 'DesglosesConsumos
            XMLW.WriteEndElement() 'UtilitiesDesgloseConsumos

            ' Running totals for the four price groups. Each sums only the non-null AFacturar
            ' values of its six periods and is written later under TotalesTipo.
            Dim totPotenciaATR As Double = 0
            Dim totEnergiaATR As Double = 0
            Dim totTerminoE As Double = 0
            Dim totTerminoReac As Double = 0

            'Desglose de precios
            XMLW.WriteStartElement("UtilitiesDesglosePrecios")
            XMLW.WriteStartElement("DesglosesPrecios")
            For x As Integer = 1 To 6
                XMLW.WriteStartElement("DesglosePrecios")
                XMLW.WriteStartElement("Tipo")
                XMLW.WriteString("Periodo " & x & " Potencia ATR")
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("Unidad")
                XMLW.WriteString("kW")
                XMLW.WriteEndElement()
                ' The raw column value is added before it is written, so a period with a null
                ' PotFactP is skipped in both the list and the total. For example, 3.45 in P1 and
                ' P2 with the rest null gives a Potencia ATR total of 6.90.
                If dtPeaje(0)("PotFactP" & x) IsNot DBNull.Value Then

                    totPotenciaATR += dtPeaje(0)("PotFactP" & x)

                    XMLW.WriteStartElement("AFacturar")
                    XMLW.WriteString(Double.Parse(dtPeaje(0)("PotFactP" & x)).ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement()
                End If
                ' When Datos.CoD is D, in either case, no access power price is written. Otherwise
                ' the price appears only when its column is not null.
                If Datos.CoD.ToUpper <> "D" Then
                    If dtPeaje(0)("PrecioPotAccesoP" & x) IsNot DBNull.Value Then
                        XMLW.WriteStartElement("Precio")
                        XMLW.WriteString(Double.Parse(dtPeaje(0)("PrecioPotAccesoP" & x)).ToString("F").Replace(",", "."))
                        XMLW.WriteEndElement()
                    End If
                End If
                XMLW.WriteEndElement() 'DesglosePrecios
            Next

            For x As Integer = 1 To 6
                XMLW.WriteStartElement("DesglosePrecios")
                XMLW.WriteStartElement("Tipo")
                XMLW.WriteString("Periodo " & x & " Energia ATR")
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("Unidad")
                XMLW.WriteString("kWh")
                XMLW.WriteEndElement()
                ' Energia ATR and Termino Energia both take their quantity from TotConsumoP under
                ' the same null test, so totEnergiaATR and totTerminoE always end up equal.
                If dtPeaje(0)("TotConsumoP" & x) IsNot DBNull.Value Then

                    totEnergiaATR += dtPeaje(0)("TotConsumoP" & x)

                    XMLW.WriteStartElement("AFacturar")
                    XMLW.WriteString(Double.Parse(dtPeaje(0)("TotConsumoP" & x)).ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement()
                End If
                ' The access energy price is written whenever its column is not null, without the
                ' Datos.CoD test used for power.
                If dtPeaje(0)("PrecioEnerAccesoP" & x) IsNot DBNull.Value Then
                    XMLW.WriteStartElement("Precio")
                    XMLW.WriteString(Double.Parse(dtPeaje(0)("PrecioEnerAccesoP" & x)).ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement() 'DesglosePrecios
            Next


            For x As Integer = 1 To 6
                XMLW.WriteStartElement("DesglosePrecios")
                XMLW.WriteStartElement("Tipo")
                XMLW.WriteString("Periodo " & x & " Termino Energia")
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("Unidad")
                XMLW.WriteString("kWh")
                XMLW.WriteEndElement()
                If dtPeaje(0)("TotConsumoP" & x) IsNot DBNull.Value Then

                    totTerminoE += dtPeaje(0)("TotConsumoP" & x)

                    XMLW.WriteStartElement("AFacturar")
                    XMLW.WriteString(Double.Parse(dtPeaje(0)("TotConsumoP" & x)).ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement()
                End If
                ' This group differs from Energia ATR only in its price, which comes from
                ' PrecioEnerP.
                If dtPeaje(0)("PrecioEnerP" & x) IsNot DBNull.Value Then
                    XMLW.WriteStartElement("Precio")
                    XMLW.WriteString(Double.Parse(dtPeaje(0)("PrecioEnerP" & x)).ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement() 'DesglosePrecios
            Next
            ' Reactive price rows sum TotConsumoReacP into totTerminoReac. Their Precio follows
            ' the same Datos.CoD rule and columns as the power group.
            For x As Integer = 1 To 6
                XMLW.WriteStartElement("DesglosePrecios")
                XMLW.WriteStartElement("Tipo")
                XMLW.WriteString("Periodo " & x & " Reactiva")
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("Unidad")
                XMLW.WriteString("kW")
                XMLW.WriteEndElement()
                If dtPeaje(0)("TotConsumoReacP" & x) IsNot DBNull.Value Then

                    totTerminoReac += dtPeaje(0)("TotConsumoReacP" & x)

                    XMLW.WriteStartElement("AFacturar")
                    XMLW.WriteString(Double.Parse(dtPeaje(0)("TotConsumoReacP" & x)).ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement()
                End If
                If Datos.CoD.ToUpper <> "D" Then
                    If dtPeaje(0)("PrecioPotAccesoP" & x) IsNot DBNull.Value Then
                        XMLW.WriteStartElement("Precio")
                        XMLW.WriteString(Double.Parse(dtPeaje(0)("PrecioPotAccesoP" & x)).ToString("F").Replace(",", "."))
                        XMLW.WriteEndElement()
                    End If
                End If
                XMLW.WriteEndElement() 'DesglosePrecios
            Next

            XMLW.WriteEndElement() 'DesglosesPrecios

            'Totales de consumo
            XMLW.WriteStartElement("TotalesTipo")

            'Totales
            XMLW.WriteStartElement("TotalTipo")
            XMLW.WriteStartElement("Tipo")
            XMLW.WriteString("Potencia ATR")
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("TotalAFacturar")
            ' A group whose six columns are all null still gets a TotalTipo, with a zero total,
            ' because every total starts at 0.
            XMLW.WriteString(totPotenciaATR.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("TotalTipo")
            XMLW.WriteStartElement("Tipo")
            XMLW.WriteString("Energia ATR")
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("TotalAFacturar")
            XMLW.WriteString(totEnergiaATR.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("TotalTipo")
            XMLW.WriteStartElement("Tipo")
            XMLW.WriteString("Termino Energia")
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("TotalAFacturar")
            XMLW.WriteString(totTerminoE.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("TotalTipo")
            XMLW.WriteStartElement("Tipo")
            XMLW.WriteString("Reactiva")
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("TotalAFacturar")
            XMLW.WriteString(totTerminoReac.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()
            XMLW.WriteEndElement()

            XMLW.WriteEndElement() 'Totales Tipo

            XMLW.WriteEndElement() 'UtilitiesDesglosePrecios


            ' The history is written from the highest-numbered column down. For CoD D the loop
            ' starts at column 12, otherwise at 14, and steps down to 1.
            XMLW.WriteStartElement("UtilitiesHistoricoConsumos")
            Dim xVal As Integer
            If Datos.CoD.ToUpper = "D" Then
                xVal = 12
            Else
                xVal = 14
            End If
            For mesA As Integer = xVal To 1 Step -1
                ' Months whose Con value is null or blank are skipped. The others write the
                ' matching Mes column as Periodo and the parsed Con value in kWh; for example,
                ' Con3 = 250 writes "250.00".
                If dtFact(0)("Con" & mesA) IsNot DBNull.Value Then
                    If dtFact(0)("Con" & mesA).ToString.Trim <> "" Then
                        XMLW.WriteStartElement("HistoricoConsumo")
                        XMLW.WriteStartElement("Periodo")
                        XMLW.WriteString(dtFact(0)("Mes" & mesA))
                        XMLW.WriteEndElement()
                        XMLW.WriteStartElement("Valor")
                        XMLW.WriteString(Double.Parse(dtFact(0)("Con" & mesA)).ToString("F").Replace(",", "."))
                        XMLW.WriteEndElement()
                        XMLW.WriteStartElement("UnidadMedida")
                        XMLW.WriteString("kWh")
                        XMLW.WriteEndElement()
                        XMLW.WriteEndElement() 'HistConsumo
                    End If
                End If
            Next
            XMLW.WriteEndElement() 'UtilitiesHistoricoConsumos
            ' Closes the extension element opened at the start. Only a run that reaches this point
            ' leaves the writer's elements balanced.
            XMLW.WriteEndElement() 'Utilities Extension

        Catch ex As Exception
            ' Any exception from a query, cast, parse or the writer ends the method here with
            ' errorGen set. Elements already written stay on XMLW.
            errorGen = True
        End Try
    End Sub

#End Region

End Class
