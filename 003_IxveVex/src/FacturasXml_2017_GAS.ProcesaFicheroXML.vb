Imports System.Data.SqlClient

Partial Public Class FacturasXml_2017_GAS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Processes the files listed in the grid with the gas screen's steps (see ProcesoFicherosF1),
    ''' using this screen's settings, tariff lookup (the tariff before the RD change for a period
    ''' starting before CalcularFechaRD), first-reading store, reading check (demasiadoLargo) and
    ''' purchase rows (GrabarComprasF1). A file is processed only while it still reads
    ''' as a gas invoice message (cabecera and factura tables).
    ''' </summary>
    Public Sub ProcesaFicheroXML()
        Try
            If gridDatos.DataSource.Rows.count <> 0 Then
                ' The tariff lambda passes True as the lookup's second argument when the date f
                ' falls before CalcularFechaRD(). For example, a date one day before that cut-off
                ' selects the earlier tariff. The first-reading delegate drops its row argument
                ' and stores from the reading alone.
                ProcesarFicherosF1(gridDatos.DataSource, AddressOf LeerLecturaGas, AddressOf EsFicheroDeEstaVersion, AddressOf AjustesFila,
                                   Function(c, f) getTarifaXML(c.ToString, f < CalcularFechaRD(), False), Sub(t, r) GrabarLecturasIniciales(t), True,
                                   AddressOf demasiadoLargo, AddressOf GrabarComprasF1)
                ' These two steps run only when ProcesarFicherosF1 returns without throwing.
                ' Otherwise the Catch shows the error, and the grid is not reloaded.
                Me.CargaGrid()
                MessageBox.Show("Proceso Completado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            Else
                MessageBox.Show("No hay ficheros para procesar en el grid", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Any failure while reading, including empty or malformed text, returns False instead of
    ''' raising, so a bad file is simply treated as not matching.
    ''' </summary>
    Private Function EsFicheroDeEstaVersion(ByVal xml As String) As Boolean
        Try
            Dim ds As New DataSet
            Using lector As New System.Xml.XmlTextReader(New IO.StringReader(xml))
                ' With no resolver, the reader cannot fetch external DTDs or entities referenced
                ' by the file while it is read.
                lector.XmlResolver = Nothing
                ' ReadXml infers the tables from the element structure, so cabecera and factura
                ' exist only if such elements appear in the text.
                ds.ReadXml(lector)
            End Using
            Return ds.Tables.Contains("cabecera") AndAlso ds.Tables.Contains("factura")
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>This screen's settings for one grid row, as ProcesarFicherosF1 reads them.</summary>
    Private Function AjustesFila(ByVal r As DataRow, ByVal l As LecturaFicheroF1) As AjustesF1
        ' The row and reading arguments are ignored. Every value depends only on CodigoEmpresa, so
        ' each row gets the same settings, and the five lookups repeat on every call.
        Dim a As New AjustesF1
        a.NoGrabarLectura = NoGrabarLectura(CodigoEmpresa)
        a.NoCompararFecha = NoCompararFecha(CodigoEmpresa)
        a.NoCompararLectura = NoCompararLectura(CodigoEmpresa)
        a.CrearContador = CrearContador(CodigoEmpresa)
        a.AltasDirectas = AltasDirectas(CodigoEmpresa)
        Return a
    End Function

    ''' <summary>
    ''' The gas screen's purchase rows of an invoice with meters, once per supplier, series and
    ''' number: the ReciboGraficoCompras receipt (customer, fiscal data of the receiving company
    ''' and its bank, transformer centre, MesesPeriodo days, the tariff's code (CodigotarifaXML),
    ''' rental 0003, meter transfer 0014, fixed term 0016, energy 0017, canon, IVA, bases and
    ''' totals) and the FacturaPeajeCompras invoice (P1 readings and consumption, amounts, the
    ''' adjustment as ExtraTotalActiva). The series is the number's part before its last 20
    ''' characters ("E" when none), or the pseudo-invoice's. An A invoice with a non-negative
    ''' total is stored negative; one with a negative total and a positive base first turns positive.
    ''' </summary>
    Private Sub GrabarComprasF1(ByVal l As LecturaFicheroF1, ByVal abo As DataRow, ByVal proveedor As Integer)
        ' Sums every concept whose code matches, so a code with no concepts gives 0. Example: two
        ' "0003" concepts of 5 and 7 give 12.
        Dim importeConcepto = Function(codigo As String) l.Conceptos.Where(Function(c) c.Codigo = codigo).Sum(Function(c) c.Importe)
        ' Example: a 23-character number gives its first 3 characters as the series. A number of
        ' 20 characters or fewer gives "E".
        Dim serie As String = If(l.NumFactura.Length > 20, l.NumFactura.Substring(0, l.NumFactura.Length - 20), "E")
        ' A pseudo-invoice of 20 characters or fewer is used whole as the series. Without a
        ' pseudo-invoice, the series is trimmed and cut to its first 4 characters, so a series of
        ' "ABCDEF" becomes "ABCD".
        If l.PseudoFactura <> "" Then serie = If(l.PseudoFactura.Length > 20, l.PseudoFactura.Substring(0, l.PseudoFactura.Length - 20), l.PseudoFactura) Else serie = Trim(Strings.Left(serie, 4))
        ' Example: "AB-12.345678901" becomes "AB12345678901", and the next line keeps its last 9
        ' characters, "345678901".
        Dim digitos As String = Replace(Replace(l.NumFactura, "-", ""), ".", "")
        If digitos.Length > 9 Then digitos = digitos.Substring(digitos.Length - 9, 9)
        Dim total As Double = l.ImporteTotal
        Dim dias As Integer = MesesPeriodo(abo("PeriodoFacturacion").ToString)

        ' The four key values here are also used for the FacturaPeajeCompras lookup below. Numero
        ' is the full invoice number, not the digits.
        Dim cmd As New SqlCommand("Select * from ReciboGraficoCompras where empresa=@Empresa and Proveedor=@Proveedor and Serie=@Serie and Numero=@Numero", db)
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@Proveedor", SqlDbType.Int).Value = proveedor
        cmd.Parameters.Add("@Serie", SqlDbType.NVarChar).Value = serie
        cmd.Parameters.Add("@Numero", SqlDbType.NVarChar).Value = l.NumFactura
        Dim da As New SqlDataAdapter(cmd)
        ' The builder derives the INSERT that da.Update runs from this SELECT, so the new row's
        ' columns must exist in ReciboGraficoCompras.
        Dim cb As New SqlCommandBuilder(da)
        Dim dt As New DataTable
        da.Fill(dt)
        ' An existing receipt only shows the message. The method still goes on to the
        ' FacturaPeajeCompras check with total left unchanged.
        If dt.Rows.Count <> 0 Then
            MessageBox.Show("Ya existe la Factura de Peaje. " & l.NumFactura & " del cliente " & abo("CodAbonado") & ".", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
        Else
            ' Example: an A invoice with total -100 and base 80 becomes 100 here, so s below
            ' becomes -1 and Total is stored as -100.
            If l.ClaseFact = "A" AndAlso total < 0 AndAlso l.BaseImponible > 0 Then total = -total
        End If
        ' s is -1 only for an A invoice whose total is zero or more. Example: an A invoice with
        ' total -100 and base -80 keeps s = 1.
        Dim s As Integer = If(l.ClaseFact = "A" AndAlso total >= 0, -1, 1)
        If dt.Rows.Count = 0 Then
            Dim r As DataRow = dt.NewRow
            r("TipoFactura") = l.TipoFactura
            r("Remesa") = l.Remesa
            r("Empresa") = CodigoEmpresa
            r("Proveedor") = proveedor
            r("ClaseFact") = l.ClaseFact
            r("FactorConversion") = l.FactorConversion
            r("ConsumokWh") = l.ConsumoKwh
            r("CaudalConsumido") = l.CaudalConsumido
            r("Serie") = serie
            r("ConPseudo") = If(l.PseudoFactura <> "", "S", "N")
            r("Numero") = l.NumFactura
            r("Cliente") = abo("CodAbonado")
            ' Year and month come from the machine clock at processing time, not from the invoice
            ' dates.
            r("AñoLectura") = Date.Now.Year
            r("BimLectura") = Date.Now.Month
            ' Each name must exist both in abo and in the receipt table, or the indexer throws.
            For Each campo As String In {"CodAbonado", "NombreAbonado", "NombreCalle", "NumDomicilio", "Ciudad", "texto-ciudad", "Modo", "extnumerodomici1", "NCC_ACTI", "N_CC_REAC", "MAXISN", "CentroTransformacion", "Circuito", "CNAE", "Poliza", "CUPS", "AmpExtension1"}
                r(campo) = abo(campo)
            Next
            r("CodPostal1") = abo("DistriPostal")
            r("cteactiva") = abo("Cteacti")
            r("CTE-MAXI") = abo("CTE_MAXI")
            r("TipoPeriodo") = abo("PeriodoFacturacion")
            ' The fiscal and bank fields are filled only when the receiving company, l.CodDestino,
            ' is found. Otherwise they stay unset.
            Dim fiscal As New SqlCommand("Select RazonFiscal,DireccionFiscal,NumeroFiscal,PoblacionFiscal,EntidadBancariaFactu,NumCuenta,ExtensionFiscal,FormaPagoFactu,CodigoPostalFiscal from Comercializadoras where empresa=@Empresa and Codigo=@Codigo", db)
            fiscal.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            fiscal.Parameters.Add("@Codigo", SqlDbType.NVarChar).Value = l.CodDestino
            Dim dtFiscal As New DataTable
            Dim daFiscal As New SqlDataAdapter(fiscal)
            daFiscal.Fill(dtFiscal)
            If dtFiscal.Rows.Count <> 0 Then
                Dim f As DataRow = dtFiscal.Rows(0)
                ' Mid from position 1 keeps at most 40 characters. A shorter name is kept whole.
                r("Nombre2Abonado") = Mid(f("RazonFiscal").ToString, 1, 40)
                r("Domicilio2") = f("DireccionFiscal")
                r("Num2Domicilio") = f("NumeroFiscal")
                r("texto-ciudad1") = Mid(f("PoblacionFiscal").ToString, 1, 40)
                r("extnumerodomici2") = f("ExtensionFiscal")
                r("CodBanco") = f("EntidadBancariaFactu")
                Dim banco As New SqlCommand("Select [ban2-nom] from TablaBan2 where [ban2-emp]=@Empresa and [ban2-cod]=@codBanco", db)
                banco.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                banco.Parameters.Add("@codBanco", SqlDbType.NVarChar).Value = f("EntidadBancariaFactu").ToString
                Dim nombreBanco As Object = banco.ExecuteScalar()
                If nombreBanco IsNot Nothing Then r("Ban2-nom") = nombreBanco
                If f("NumCuenta").ToString <> "" Then
                    r("NumCuenta") = f("NumCuenta")
                    ' Example: an account of "11112222334444444444" gives the branch "2222"
                    ' (positions 5 to 8) and DC "33" (positions 9 to 10).
                    r("CSucursal") = Mid(f("NumCuenta"), 5, 4)
                    r("DC") = Mid(f("NumCuenta"), 9, 2)
                End If
                r("ENERGIA-CAL") = f("FormaPagoFactu")
                r("CodPostal2") = f("CodigoPostalfiscal")
            End If
            r("NIF") = l.Nif
            Dim centro As New SqlCommand("Select NomCentro from Centros where empresa=@Empresa and Codcentro=@codCentro", db)
            centro.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            centro.Parameters.Add("@codCentro", SqlDbType.NVarChar).Value = abo("CentroTransformacion").ToString
            Dim nombreCentro As Object = centro.ExecuteScalar()
            ' Only the first 20 characters of the centre name are stored. No centre, or a null
            ' name, leaves the column unset.
            If nombreCentro IsNot Nothing AndAlso Not IsDBNull(nombreCentro) Then r("NomCentro") = Mid(nombreCentro.ToString, 1, 20)
            ' These columns are always written as 0 on the receipt, whatever the invoice holds.
            For Each campo As String In {"Punta", "Valle", "Llana", "Reactiva", "maximetro", "maximetro2", "PuntaAnterior", "LlanaAnterior", "ValleAnterior", "PtsPotencia", "Ptskwh",
                                         "ConsumoPunta", "ConsumoValle", "ConsumoLlana", "ConsumoReactiva", "alqreac", "ACTIVA", "ConsumoTotalActiva2", "Impuesto", "coeficiente",
                                         "ImporteDiscriminador", "ImporteReactiva", "PCKWNOC", "costeservicio"}
                r(campo) = 0
            Next
            r("DiasFacturar") = dias
            r("DiasFacturar1") = dias
            r("DiasFacturar2") = dias
            r("nombretarifa") = l.Tarifa
            ' CodigotarifaXML is called only when the tariff name is non-empty.
            If l.Tarifa <> "" Then r("Tarifa") = CodigotarifaXML(l.Tarifa)
            ' Nine digits always fit in an Integer. Any letter left in the digits makes TryParse
            ' fail, and NumFactura stays unset.
            If Integer.TryParse(digitos, Nothing) Then r("NumFactura") = digitos
            r("talqreac") = s * importeConcepto("0003")
            r("alquilermes") = s * importeConcepto("0003")
            r("ImporteCesionContador") = s * importeConcepto("0014")
            r("ImporteCanon") = s * l.ImporteCanon
            If l.ImporteCanon <> 0 Then r("TextoCanon") = "Canon IRC"
            r("ConsumoTotalActiva1") = l.ActivaConsumo(1)
            r("Iva") = l.Iva
            r("Iva1") = l.Iva
            r("Iva2") = l.Iva2
            r("FechaBoeFra") = l.FechaBoe
            r("boe") = Format(l.FechaBoe, "dd/MM/yyyy")
            r("BaseImponible") = s * l.BaseImponible
            r("Base1") = s * l.BaseImponible
            ' Base2 is what the total holds beyond the base and the tax. Example: total 125, base
            ' 100 and cuota 21 give 4, times s.
            r("Base2") = s * (l.ImporteTotal - (l.BaseImponible + l.CuotaIva))
            r("ImporteIva") = s * l.CuotaIva
            r("Cuota1") = s * l.CuotaIva
            r("Cuota2") = 0
            ' Uses the file's original total rather than the flipped one. Example: an A invoice
            ' with total 121 and base 100 gives -121, and an N invoice with total 121 gives 121.
            r("Importe") = If(s = -1 AndAlso l.BaseImponible > 0 AndAlso l.ImporteTotal > 0, -l.ImporteTotal, l.ImporteTotal)
            r("ImportePotencia") = s * importeConcepto("0016")
            r("ImporteConsumo") = s * importeConcepto("0017")
            r("Fecha") = l.FechaFactura
            r("FechaRegistro") = l.FechaFactura
            r("FechaLectura") = l.FechaHasta
            r("FechaLecturaAnt") = l.FechaDesde
            ' Only class "N" is marked "A". Every other class, including "A", is marked "M".
            r("AM") = If(l.ClaseFact <> "N", "M", "A")
            r("TipoCliente") = "P"
            r("TraspasoProveedores") = "N"
            dt.Rows.Add(r)
            da.Update(dt)
        End If

        ' This lookup is independent of the receipt, so the toll invoice is written even when the
        ' receipt already existed.
        cmd = New SqlCommand("Select * from FacturaPeajeCompras where empresa=@Empresa and Proveedor=@Proveedor and Serie=@Serie and Numero=@Numero", db)
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@Proveedor", SqlDbType.Int).Value = proveedor
        cmd.Parameters.Add("@Serie", SqlDbType.NVarChar).Value = serie
        cmd.Parameters.Add("@Numero", SqlDbType.NVarChar).Value = l.NumFactura
        da = New SqlDataAdapter(cmd)
        cb = New SqlCommandBuilder(da)
        dt = New DataTable
        da.Fill(dt)
        If dt.Rows.Count <> 0 Then Exit Sub
        Dim p As DataRow = dt.NewRow
        p("Empresa") = CodigoEmpresa
        p("Proveedor") = proveedor
        p("Serie") = serie
        p("Numero") = l.NumFactura
        p("Cliente") = abo("CodAbonado")
        p("CodAbonado") = abo("CodAbonado")
        p("CliCualificadoPeaje") = abo("CodAbonado")
        p("Año") = Date.Now.Year
        p("Mes") = Date.Now.Month
        If Integer.TryParse(digitos, Nothing) Then p("NumFactura") = digitos
        ' Only period 1 readings are taken from the file.
        p("LecturaP1Ant") = l.ActivaAnterior(1)
        p("LecturaP1Act") = l.ActivaActual(1)
        p("ConsumoP1") = s * l.ActivaConsumo(1)
        p("TotConsumoP1") = s * l.ActivaConsumo(1)
        p("ImportePotP1") = s * importeConcepto("0016")
        p("ImporteEnerP1") = s * importeConcepto("0017")
        p("PrecioEnerP1") = 0
        ' Columns are built by name. For example, period 3 sets "TextP3" to "P3" and zeroes
        ' "PrecioMaxP3" through "PerdidasP3". Period 1 keeps the amounts set above.
        For periodo As Integer = 1 To 6
            ' In a single-line If, both statements after the colon run only for periods 2 to 6.
            If periodo > 1 Then p("ImportePotP" & periodo) = 0 : p("ImporteEnerP" & periodo) = 0
            p("TextP" & periodo) = "P" & periodo
            For Each campo As String In {"PrecioMaxP", "ImporteMaxP", "RecP", "CantRecP", "PerdidasP"}
                p(campo & periodo) = 0
            Next
        Next
        p("ImporteAlquiler") = s * importeConcepto("0003")
        p("TipoPeriodo") = abo("PeriodoFacturacion")
        p("AM") = If(l.ClaseFact <> "N", "M", "A")
        p("BaseImponible") = s * l.BaseImponible
        p("IVA") = l.Iva
        p("CuotaIVA") = s * l.CuotaIva
        ' Example: an A invoice whose file total is 121 stores -121, and one flipped from -100
        ' above also stores -100.
        p("Total") = s * total
        p("EmpCualificadoPeaje") = l.CodEmisora
        p("CP") = "P"
        ' The adjustment is stored as read, without the sign s.
        p("ExtraTotalActiva") = l.Ajuste
        dt.Rows.Add(p)
        da.Update(dt)
    End Sub

End Class
