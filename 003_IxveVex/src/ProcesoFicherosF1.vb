Imports System.Data.SqlClient
Imports System.Globalization
Imports System.IO
Imports System.Xml

''' <summary>
''' The processing step of the invoice XML screens (FacturasXml, FacturasXml2017, FacturasXmlTD,
''' FacturasXmlV3 and FacturasXml_2017_GAS), after FacturasXml_GAS.ProcesaFicheroXML: rows in state
''' Rechazado are filed under Rechazados; open rows whose incident is not 1, 2 or 3 get their meter
''' reading written to LECTURAS (unless NoGrabarLectura is set or the incident is 10), with the same
''' checks against the customer's last reading (incident 5, waived by NoCompararFecha and
''' NoCompararLectura) and incident 4 when the customer has no reading yet; the incident is stored,
''' the invoice is marked Procesado and the file is filed under Aceptados. Each screen first checks
''' that the file still reads as its own version's message.
''' </summary>
Public Module ProcesoFicherosF1

    ''' <summary>One invoice's key and its meter reading, by period P1 to P6 (index 1 to 6).</summary>
    Public Class LecturaFicheroF1
        Public NumFactura As String = ""
        Public CodEmisora As String = ""
        Public PseudoFactura As String = ""
        Public FechaDesde As Date
        Public FechaHasta As Date
        Public ConLecturas As Boolean
        Public ActivaAnterior(6), ActivaActual(6), ActivaConsumo(6) As Double
        Public ReactivaAnterior(6), ReactivaActual(6), ReactivaConsumo(6) As Double
        Public SalidaAnterior(6), SalidaActual(6), SalidaConsumo(6) As Double
        Public Maximetro(6) As Double
    End Class

    ''' <summary>
    ''' Reads an electricity F1 message: the invoice whose NumeroFactura is numFactura (the first
    ''' FacturaATR when empty or not found), the sender from the header, and every Integrador of its
    ''' Medidas: AE active, R1 reactive, AS exported energy, PM maximeter. The period is the last
    ''' digit of CodigoPeriodo (a single-period code ending in 0 is P1).
    ''' </summary>
    Public Function LeerLecturaElectricidad(ByVal xml As String, ByVal numFactura As String) As LecturaFicheroF1
        Dim doc As New XmlDocument
        doc.XmlResolver = Nothing
        doc.LoadXml(xml)
        Dim l As New LecturaFicheroF1
        l.CodEmisora = TextoF1(doc.DocumentElement, ".//*[local-name()='CodigoREEEmpresaEmisora']")
        Dim facturas As XmlNodeList = doc.SelectNodes("//*[local-name()='FacturaATR']")
        Dim factura As XmlNode = If(facturas.Count > 0, facturas(0), doc.DocumentElement)
        For Each f As XmlNode In facturas
            If numFactura <> "" AndAlso TextoF1(f, ".//*[local-name()='NumeroFactura']") = numFactura Then factura = f
        Next
        l.NumFactura = TextoF1(factura, ".//*[local-name()='NumeroFactura']")
        For Each integrador As XmlNode In factura.SelectNodes(".//*[local-name()='Integrador']")
            Dim codigo As String = TextoF1(integrador, "*[local-name()='CodigoPeriodo']")
            Dim p As Integer = If(codigo = "", 1, Val(codigo.Substring(codigo.Length - 1)))
            If p < 1 OrElse p > 6 Then p = 1
            Dim desde As XmlNode = integrador.SelectSingleNode("*[local-name()='LecturaDesde']")
            Dim hasta As XmlNode = integrador.SelectSingleNode("*[local-name()='LecturaHasta']")
            If desde Is Nothing OrElse hasta Is Nothing Then Continue For
            Dim anterior As Double = NumeroF1(TextoF1(desde, "*[local-name()='Lectura']"))
            Dim actual As Double = NumeroF1(TextoF1(hasta, "*[local-name()='Lectura']"))
            Dim calculado As String = TextoF1(integrador, "*[local-name()='ConsumoCalculado']")
            Dim consumo As Double = If(calculado <> "", NumeroF1(calculado), actual - anterior)
            Select Case TextoF1(integrador, "*[local-name()='Magnitud']")
                Case "AE"
                    l.ActivaAnterior(p) = anterior : l.ActivaActual(p) = actual : l.ActivaConsumo(p) = consumo
                    If Not l.ConLecturas Then
                        l.FechaDesde = FechaF1(TextoF1(desde, "*[local-name()='FechaHora']"))
                        l.FechaHasta = FechaF1(TextoF1(hasta, "*[local-name()='FechaHora']"))
                        l.ConLecturas = True
                    End If
                Case "R1"
                    l.ReactivaAnterior(p) = anterior : l.ReactivaActual(p) = actual : l.ReactivaConsumo(p) = consumo
                Case "AS"
                    l.SalidaAnterior(p) = anterior : l.SalidaActual(p) = actual : l.SalidaConsumo(p) = consumo
                Case "PM"
                    l.Maximetro(p) = actual
            End Select
        Next
        Return l
    End Function

    ''' <summary>
    ''' Reads a gas invoice message: cabecera/empresaemisora, the factura whose numfactura is
    ''' numFactura (else the first) with its NumPseudoFactura, and its first medidor: feclecant,
    ''' feclecact and the numerador's lectant, lecact and consumo as P1 active energy.
    ''' </summary>
    Public Function LeerLecturaGas(ByVal xml As String, ByVal numFactura As String) As LecturaFicheroF1
        Dim doc As New XmlDocument
        doc.XmlResolver = Nothing
        doc.LoadXml(xml)
        Dim l As New LecturaFicheroF1
        l.CodEmisora = TextoF1(doc.DocumentElement, ".//*[local-name()='cabecera']/*[local-name()='empresaemisora']")
        Dim facturas As XmlNodeList = doc.SelectNodes("//*[local-name()='factura']")
        Dim factura As XmlNode = If(facturas.Count > 0, facturas(0), doc.DocumentElement)
        For Each f As XmlNode In facturas
            If numFactura <> "" AndAlso TextoF1(f, "*[local-name()='numfactura']") = numFactura Then factura = f
        Next
        l.NumFactura = TextoF1(factura, "*[local-name()='numfactura']")
        l.PseudoFactura = TextoF1(factura, "*[local-name()='NumPseudoFactura']")
        Dim medidor As XmlNode = factura.SelectSingleNode(".//*[local-name()='medidor']")
        If medidor IsNot Nothing Then
            For Each numerador As XmlNode In medidor.SelectNodes(".//*[local-name()='numerador']")
                l.ActivaAnterior(1) = NumeroF1(TextoF1(numerador, "*[local-name()='lectant']"))
                l.ActivaActual(1) = NumeroF1(TextoF1(numerador, "*[local-name()='lecact']"))
                l.ActivaConsumo(1) = NumeroF1(TextoF1(numerador, "*[local-name()='consumo']"))
                l.ConLecturas = True
            Next
            If l.ConLecturas Then
                l.FechaDesde = FechaF1(TextoF1(medidor, "*[local-name()='feclecant']"))
                l.FechaHasta = FechaF1(TextoF1(medidor, "*[local-name()='feclecact']"))
            End If
        End If
        Return l
    End Function

    ''' <summary>
    ''' Processes the grid's rows as described for the module. leer turns a file and the row's
    ''' invoice number into its reading; esDeLaVersion tells whether the file reads as the screen's
    ''' own message (a file that does not is reported and left as it is); ajustes gives the row's
    ''' NoGrabarLectura, NoCompararFecha and NoCompararLectura settings. conPseudoFactura adds the
    ''' pseudo-invoice to the FacturasXML key, as the gas tables have it.
    ''' </summary>
    Public Sub ProcesarFicherosF1(ByVal origen As Object, ByVal leer As Func(Of String, String, LecturaFicheroF1),
                                  ByVal esDeLaVersion As Func(Of String, Boolean), ByVal ajustes As Func(Of DataRow, Integer()),
                                  ByVal conPseudoFactura As Boolean)
        Dim tabla As DataTable = If(TypeOf origen Is DataView, CType(origen, DataView).ToTable(), CType(origen, DataTable))
        Dim dtIncidencias As New DataTable
        Dim adpIncidencias As New SqlDataAdapter(New SqlCommand("SELECT * FROM IncidenciasXMLFacturas", db))
        adpIncidencias.Fill(dtIncidencias)
        If db.State <> ConnectionState.Open Then db.Open()

        For Each row As DataRow In tabla.Rows
            Dim xml As String = row("Fichero").ToString
            Dim nombre As String = row("Nombre Fichero").ToString
            If row("Estado").ToString = "Rechazado" Then
                ArchivarF1(xml, "Rechazados", nombre)
                Continue For
            End If
            Dim codigo As Integer = If(IsDBNull(row("CodigoIncidencia")), 0, CInt(row("CodigoIncidencia")))
            If row("Estado").ToString <> "Abierto" OrElse codigo = 1 OrElse codigo = 2 OrElse codigo = 3 Then Continue For
            If Not esDeLaVersion(xml) Then
                MessageBox.Show("El fichero " & nombre & " no es el tipo de fichero esperado.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Continue For
            End If
            If codigo <> 10 Then codigo = 0
            Dim texto As String = row("TextoIncidencia").ToString
            Dim numFactura As String = If(tabla.Columns.Contains("FacturaATR"), row("FacturaATR").ToString, If(tabla.Columns.Contains("NumFactura"), row("NumFactura").ToString, ""))
            Dim l As LecturaFicheroF1 = leer(xml, numFactura)
            Dim cliente As Integer = CInt(Val(row("Codigo Cliente").ToString))

            Dim a() As Integer = ajustes(row)
            If codigo <> 10 AndAlso a(0) <> 1 AndAlso l.ConLecturas Then
                GrabarLecturaF1(l, cliente, codigo, texto, dtIncidencias, a(1), a(2))
            End If

            Dim clave As String = " where Empresa=@empresa and NumFactura=@numFac and codEmisora=@codEmisora" & If(conPseudoFactura, " and PseudoFactura=@PseudoFactura", "")
            Dim cmd As New SqlCommand("Update FacturasXML SET CodigoIncidencia=@incidencia, TextoIncidencia=@textoIncidencia, Estado='Procesado'" & clave, db)
            cmd.Parameters.Add("@incidencia", SqlDbType.Int).Value = codigo
            cmd.Parameters.Add("@textoIncidencia", SqlDbType.NVarChar).Value = texto
            cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = l.NumFactura
            cmd.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = l.CodEmisora
            cmd.Parameters.Add("@PseudoFactura", SqlDbType.NVarChar).Value = l.PseudoFactura
            cmd.ExecuteNonQuery()
            ArchivarF1(xml, "Aceptados", nombre)
        Next
    End Sub

    ''' <summary>
    ''' Writes the reading as the period after the customer's last one (rolling into the next year
    ''' after 12 for monthly billing, else after 6), unless a check stops it. An existing row for
    ''' that period is replaced only if the user agrees, as in the gas screen.
    ''' </summary>
    Private Sub GrabarLecturaF1(ByVal l As LecturaFicheroF1, ByVal cliente As Integer, ByRef codigo As Integer, ByRef texto As String,
                              ByVal dtIncidencias As DataTable, ByVal noCompararFecha As Integer, ByVal noCompararLectura As Integer)
        Dim cmd As New SqlCommand("select top 1 * from Lecturas where Empresa=@Empresa and CodAbonado=@Cliente order by AñoLectura desc, BimLectura desc", db)
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = cliente
        Dim ultima As New DataTable
        Dim da As New SqlDataAdapter(cmd)
        da.Fill(ultima)
        If ultima.Rows.Count = 0 Then
            AnotarIncidenciaF1(4, codigo, texto, dtIncidencias)
            Exit Sub
        End If
        Dim continuar As Boolean = True
        Dim previa As DataRow = ultima.Rows(0)
        If Not IsDBNull(previa("FechaLectura")) AndAlso Math.Abs(DateDiff(DateInterval.Day, l.FechaDesde, CDate(previa("FechaLectura")))) > 1 Then
            AnotarIncidenciaF1(5, codigo, texto, dtIncidencias)
            If noCompararFecha <> 1 Then continuar = False
        End If
        If l.ActivaAnterior(1) <> If(IsDBNull(previa("P1ActivaActual")), 0, CDbl(previa("P1ActivaActual"))) Then
            If codigo <> 5 Then AnotarIncidenciaF1(5, codigo, texto, dtIncidencias)
            If noCompararLectura <> 1 Then continuar = False
        End If
        If Not continuar Then Exit Sub

        Dim cmdMeses As New SqlCommand("select Periodos.meses from Abonados inner join Periodos on Abonados.empresa=Periodos.empresa and Abonados.periodoFacturacion=Periodos.tipo where Abonados.empresa=@Empresa and Abonados.CodAbonado=@Cliente", db)
        cmdMeses.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        cmdMeses.Parameters.Add("@Cliente", SqlDbType.Int).Value = cliente
        Dim meses As Object = cmdMeses.ExecuteScalar()
        Dim año As Integer = previa("AñoLectura")
        Dim bim As Integer = previa("BimLectura") + 1
        If bim > If(meses IsNot Nothing AndAlso Not IsDBNull(meses) AndAlso CInt(meses) = 1, 12, 6) Then
            año += 1
            bim = 1
        End If

        Dim sel As New SqlCommand("Select * from Lecturas where Empresa=@Empresa and AñoLectura=@Año and BimLectura=@Bim and CodAbonado=@Cliente", db)
        sel.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        sel.Parameters.Add("@Año", SqlDbType.Int).Value = año
        sel.Parameters.Add("@Bim", SqlDbType.Int).Value = bim
        sel.Parameters.Add("@Cliente", SqlDbType.Int).Value = cliente
        Dim daLectura As New SqlDataAdapter(sel)
        Dim cb As New SqlCommandBuilder(daLectura)
        Dim dtLectura As New DataTable
        daLectura.Fill(dtLectura)
        If dtLectura.Rows.Count <> 0 Then
            If MsgBox("Ya existe lectura en el Cliente " & cliente & " ¿Desea sobreescribirla?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
            dtLectura.Rows(0).Delete()
            daLectura.Update(dtLectura)
            dtLectura.AcceptChanges()
        End If
        Dim nueva As DataRow = dtLectura.NewRow
        nueva("Empresa") = CodigoEmpresa
        nueva("CodAbonado") = cliente
        nueva("AñoLectura") = año
        nueva("BimLectura") = bim
        nueva("FechaLecturaAnt") = l.FechaDesde
        nueva("FechaLectura") = l.FechaHasta
        For p As Integer = 1 To 6
            nueva("P" & p & "ActivaAnterior") = l.ActivaAnterior(p)
            nueva("P" & p & "ActivaActual") = l.ActivaActual(p)
            nueva("P" & p & "ActivaConsumo") = l.ActivaConsumo(p)
            nueva("P" & p & "ReactivaAnterior") = l.ReactivaAnterior(p)
            nueva("P" & p & "ReactivaActual") = l.ReactivaActual(p)
            nueva("P" & p & "ReactivaConsumo") = l.ReactivaConsumo(p)
            nueva("P" & p & "SalidaAnterior") = l.SalidaAnterior(p)
            nueva("P" & p & "SalidaActual") = l.SalidaActual(p)
            nueva("P" & p & "SalidaConsumo") = l.SalidaConsumo(p)
            nueva("P" & p & "Maximetro") = l.Maximetro(p)
        Next
        dtLectura.Rows.Add(nueva)
        daLectura.Update(dtLectura)
    End Sub

    ''' <summary>Keeps the first incident code and appends every incident's text.</summary>
    Private Sub AnotarIncidenciaF1(ByVal nueva As Integer, ByRef codigo As Integer, ByRef texto As String, ByVal dtIncidencias As DataTable)
        If codigo = 0 Then codigo = nueva
        Dim filas() As DataRow = dtIncidencias.Select("Codigo=" & nueva)
        If filas.Length > 0 Then texto &= filas(0)("Texto").ToString & ". "
    End Sub

    ''' <summary>Saves the file under FacturasXML\year-month\year-month-day\carpeta.</summary>
    Private Sub ArchivarF1(ByVal xml As String, ByVal carpeta As String, ByVal nombre As String)
        Dim ruta As String = AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\" & carpeta
        If Not Directory.Exists(ruta) Then Directory.CreateDirectory(ruta)
        Dim doc As New XmlDocument
        doc.XmlResolver = Nothing
        doc.LoadXml(xml)
        doc.Save(ruta & "\" & nombre)
    End Sub

    Private Function TextoF1(ByVal nodo As XmlNode, ByVal ruta As String) As String
        Dim n As XmlNode = nodo.SelectSingleNode(ruta)
        Return If(n Is Nothing, "", n.InnerText.Trim())
    End Function

    Private Function NumeroF1(ByVal texto As String) As Double
        Dim valor As Double
        Double.TryParse(texto, NumberStyles.Float, CultureInfo.InvariantCulture, valor)
        Return valor
    End Function

    Private Function FechaF1(ByVal texto As String) As Date
        Dim valor As Date
        Date.TryParse(texto, CultureInfo.InvariantCulture, DateTimeStyles.None, valor)
        Return valor.Date
    End Function

End Module
