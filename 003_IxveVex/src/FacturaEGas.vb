' Builds one Facturae 3.2 XML electronic invoice for a gas invoice number from SQL Server data and
' writes it to a file in the application's "Factura Electronica GAS" folder. The constructor loads
' the invoice row (dtFact) and the subscriber row (dtAbonados), calls Llenalineas to build the
' line table and gross total, then writes the header, the seller and buyer parties and the invoice
' body in that order. The body writer calls the tax, line, payment, reading, supply-address and
' utilities-extension writers, and they all read row 0 of those tables. Most helpers catch their
' own exceptions and set the shared errorGen flag instead of throwing. The constructor checks that
' flag after each top-level section and aborts, and it reports the outcome through its ByRef check
' argument. The nested Empresa class loads the issuing company's name, tax number and address
' once, when the FacturaEGas instance is created.
Imports System.Xml
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports IxveVex.FacturaE1
Imports System.CodeDom
Imports System.IO
Imports System.Security.Cryptography.X509Certificates

Public Class FacturaEGas

    ''' <summary>
    ''' Passed ByRef to CrearCabecera. With False the header gets the "I" modality and the
    ''' single-invoice Batch branch, with InvoicesCount "1" and currency "EUR".
    ''' </summary>
    Dim Modalidad As Boolean = False
    Dim extensiones As Boolean = False
    Dim iban As Boolean = True
    ''' <summary>
    ''' Gates every optional EquivalentInEuros element in the header, tax and line blocks. While it
    ''' is False, none of those elements is written.
    ''' </summary>
    Dim eqInEur As Boolean = False
    Dim dtDatos As DataTable
    ''' <summary>
    ''' sql, cmd and da are scratch fields shared by most helpers, and each helper overwrites them.
    ''' A command must be executed before another helper is called, or it will be replaced under the
    ''' caller.
    ''' </summary>
    Dim sql As String
    Dim cmd As SqlCommand
    Dim da As SqlDataAdapter
    ''' <summary>
    ''' Filled by CrearPersona only for a buyer classified as a natural person. It holds
    ''' NombreAbonado, Nombre, Apellido1 and Apellido2, read by position.
    ''' </summary>
    Dim dtPersona As DataTable
    ''' <summary>
    ''' The invoice number exactly as the caller passed it. It is bound as NVarChar in the
    ''' ReciboGrafico queries and as Int in the FacturaPeaje queries, so those Int queries need it
    ''' to be numeric.
    ''' </summary>
    Dim NumFactura As String
    ''' <summary>
    ''' As a field initializer, this runs when the object is created, before the constructor's Try
    ''' block. A failure inside Empresa's constructor therefore reaches the caller of New instead of
    ''' the message-box Catch below.
    ''' </summary>
    Dim Emp As New Empresa()
    ''' <summary>
    ''' Invoice lines built by Llenalineas. CrearCuerpoFacturas reads them by column position: 0
    ''' concept, 2 quantity, 3 price, 4 total, 5 discount text, 6 discount amount, 7 gross. The
    ''' column order must not change.
    ''' </summary>
    Dim dtLineas As New DataTable
    ''' <summary>
    ''' Running sum of the line gross amounts in Llenalineas, which copies it into totalimporteBruto
    ''' when it finishes.
    ''' </summary>
    Dim ImporteBruto As Double
    Dim dtAbonados As New DataTable
    ''' <summary>
    ''' Holds the ReciboGrafico row for the invoice plus Abonados.IdContrato. The constructor
    ''' guarantees a row exists, and every helper reads only row 0.
    ''' </summary>
    Dim dtFact As New DataTable
    ''' <summary>
    ''' Filled by CrearLecturas, CrearDireccionSuminitro and CrearExtensiones, each running the same
    ''' FacturaPeaje query. Each Fill adds rows to the same table, and readers only ever use row 0.
    ''' </summary>
    Dim dtPeaje As New DataTable
    ''' <summary>
    ''' Distributor rows filled by both CrearDireccionSuminitro and CrearExtensions; only
    ''' CrearExtensiones reads it, through row 0 and a row-count check.
    ''' </summary>
    Dim dtDist As New DataTable
    ''' <summary>
    ''' Invoice total from ReciboGrafico.Importe. It is written unchanged as every batch total,
    ''' InvoiceTotal, TotalOutstandingAmount, TotalExecutableAmount and the payment
    ''' InstallmentAmount.
    ''' </summary>
    Dim Importe As Double
    ''' <summary>
    ''' Set to True by helpers instead of throwing. The constructor tests it after the header, after
    ''' the parties and after the body, and turns it into an exception that cancels the invoice.
    ''' </summary>
    Dim errorGen As Boolean = False
    ''' <summary>
    ''' Generates the file for one invoice. check ends True only when every section finished without
    ''' errorGen or an exception. codificacion selects the file encoding: 1 is UTF-8, and 0 or any
    ''' other value is ASCII.
    ''' </summary>
    Public Sub New(ByVal Factura As String, ByRef check As Boolean, Optional ByVal codificacion As Integer = 0)

        ' Declared outside the Try so the Catch can close a writer that was opened before the
        ' failure.
        Dim XMLW As XmlTextWriter = Nothing
        Try
            NumFactura = Factura
            ' The left join adds the contract id without dropping invoices whose subscriber row is
            ' missing. That case is caught by the separate Abonados query below.
            sql = "SELECT ReciboGrafico.*,Abonados.IdContrato from ReciboGrafico left join Abonados on ReciboGrafico.empresa=Abonados.empresa and ReciboGrafico.codabonado=Abonados.codabonado WHERE ReciboGrafico.NumFactura = @Factura"
            cmd = New SqlCommand(sql, db)
            cmd.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = NumFactura
            da = New SqlDataAdapter(cmd)
            da.Fill(dtFact)
            If dtFact.Rows.Count = 0 Then
                Throw New Exception("La factura " + NumFactura + " no se ha encontrado en la base de datos. Cancelando generación de factura-e.")
            End If
            Importe = Double.Parse(dtFact(0).Item("Importe").ToString)
            ' Implicit conversion of the column. A NULL CodAbonado throws here, which goes to the
            ' Catch and shows the message.
            Dim CodAbonado As Integer = dtFact(0)("CodAbonado")

            ' Looked up by the invoice's company and CodAbonado.
            sql = "SELECT * FROM Abonados WHERE Empresa=@Empresa AND CodAbonado=@CodAbonado"
            cmd = New SqlCommand(sql, db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = dtFact(0)("Empresa")
            cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = CodAbonado
            da = New SqlDataAdapter(cmd)
            da.Fill(dtAbonados)
            If dtAbonados.Rows.Count = 0 Then
                Throw New Exception("Cancelando la generación de factura-e " + NumFactura + " por faltar los datos del abonado.")
            End If

            ' Must run before CrearCuerpoFacturas, which needs dtLineas and totalimporteBruto. A
            ' failure inside it only sets errorGen, so it is first noticed at the check after the
            ' header.
            Llenalineas()

            Dim xmlWString As New StringWriter
            Dim xmlWTexto As New XmlTextWriter(xmlWString)

            'Iniciar Clase.
            Dim directorio As String = Datos.AppPath(False) & "\" & "Factura Electronica GAS"

            If Not Directory.Exists(directorio) Then
                MkDir(directorio)
            End If

            ' Subscriber code zero-padded to ten digits for the file name; for example, 123
            ' becomes "0000000123".
            Dim codigoabonado As String = CodAbonado.ToString("D10")

            Dim numerofactura As String
            ' Normalises the invoice number to exactly ten characters. "4567" gets six leading
            ' zeros, because the loop runs from 0 to 5, giving "0000004567". "123456789012" keeps
            ' its last ten characters, "3456789012".
            If NumFactura.Length < 10 Then
                numerofactura = NumFactura
                For Facturas As Integer = 0 To 9 - NumFactura.Length
                    numerofactura = "0" + numerofactura
                Next
            Else
                numerofactura = NumFactura.Substring(NumFactura.Length - 10)
            End If

            Dim codificacionescrita As Encoding

            ' Maps the optional argument to an Encoding. Unknown values fall back to ASCII rather
            ' than failing.
            Select Case codificacion
                Case 0
                    codificacionescrita = Encoding.ASCII
                Case 1
                    codificacionescrita = Encoding.UTF8
                Case Else
                    codificacionescrita = Encoding.ASCII
            End Select

            ' Opens the output file, for example Facturae0000000123 followed by 0000004567 and
            ' .xml. The file is created or overwritten, so regenerating an invoice replaces the
            ' previous file.
            XMLW = New XmlTextWriter(directorio + "\" + "Facturae" + codigoabonado + numerofactura + ".xml", codificacionescrita)

            XMLW.Formatting = Formatting.Indented
            XMLW.Indentation = 4

            ' The root element keeps the fe prefix, and the three namespace declarations are
            ' written as plain attributes. The child elements below are written without a prefix.
            XMLW.WriteStartDocument()
            XMLW.WriteStartElement("fe:Facturae")
            XMLW.WriteAttributeString("xmlns:ds", "http://www.w3.org/2000/09/xmldsig#")
            XMLW.WriteAttributeString("xmlns:fe", "http://www.facturae.es/Facturae/2009/v3.2/Facturae")
            XMLW.WriteAttributeString("xmlns:utilities", "http://www.facturae.es/Facturae/Extensions/Utilities")

            'Crear Cabecera.
            XMLW.WriteStartElement("FileHeader")

            ' Issuer type 1 makes the header say "EM" and skips the ThirdParty block.
            CrearCabecera(Modalidad, 1, XMLW)

            ' A failure from Llenalineas or the header closes the writers and throws. The message
            ' is then shown once by the Catch, and check becomes False.
            If errorGen Then
                xmlWString.Close()
                XMLW.Close()
                Throw New Exception("Cancelando la generación de factura-e " + NumFactura)
            End If
            ' FileHeader is only closed after the check, because the exception path abandons the
            ' document.
            XMLW.WriteEndElement()

            'Creación Partes.
            XMLW.WriteStartElement("Parties")

            ' The seller must come before the buyer. Each call opens its party element, and
            ' CrearPersona closes it at the end.
            CrearPartes(True, XMLW)

            CrearPartes(False, XMLW)

            If errorGen Then
                xmlWString.Close()
                XMLW.Close()
                Throw New Exception("Cancelando la generación de factura-e " + NumFactura)
            End If
            XMLW.WriteEndElement()

            'Creación factura.
            XMLW.WriteStartElement("Invoices")

            ' Writes the whole Invoice element. Any exception inside it is turned into errorGen,
            ' which is tested next.
            CrearCuerpoFacturas(XMLW)

            If errorGen Then
                xmlWString.Close()
                XMLW.Close()
                Throw New Exception("Cancelando la generación de factura-e " + NumFactura)
            End If
            XMLW.WriteEndElement()

            XMLW.WriteEndElement()

            Debug.Write(XMLW)
            ' Flush pushes the buffered XML to the file before it is closed.
            XMLW.Flush()

            Dim stringMostrar As String = xmlWString.ToString
            stringMostrar = Regex.Replace(stringMostrar, "&lt;", "<")
            stringMostrar = Regex.Replace(stringMostrar, "&gt;", ">")

            xmlWString.Close()
            XMLW.Close()

            ' Only reached when all three errorGen checks passed and no exception escaped.
            check = True
        Catch ex As Exception
            ' On any failure the partly written file is closed, not deleted. The message is shown
            ' to the user and check is set to False.
            If XMLW IsNot Nothing AndAlso XMLW.WriteState <> WriteState.Closed Then XMLW.Close()
            MessageBox.Show(ex.Message, "Welnerio")
            check = False
        End Try

    End Sub

    ''' <summary>
    ''' Writes the children of FileHeader: schema version, modality, issuer type, an optional
    ''' ThirdParty block and Batch. Every amount uses format "F" with any comma replaced by a dot.
    ''' Because "F" adds no grouping separators, only the decimal separator is affected; under a
    ''' comma culture, 1234.5 becomes "1234,50", then "1234.50".
    ''' </summary>
    Private Sub CrearCabecera(ByRef Modalidad As Boolean, ByVal Tipoemisor As Integer, ByRef XMLW As XmlTextWriter)
        Dim facturaSustituye As Boolean = False 'Si la factura REEMPLAZA a otra anterior
        Dim facturaRectifica As Boolean = False 'Si la factura RECTIFICA a otra anterior
        Dim ImpIndirectoDesglosado As Boolean = True

        XMLW.Formatting = Formatting.Indented
        XMLW.Indentation = 4

        XMLW.WriteStartElement("SchemaVersion")
        XMLW.WriteString("3.2")
        XMLW.WriteEndElement()

        XMLW.WriteStartElement("Modality")
        If Modalidad = True Then
            XMLW.WriteString("L")
        Else
            XMLW.WriteString("I")
        End If
        XMLW.WriteEndElement()

        XMLW.WriteStartElement("InvoiceIssuerType")
        ' Values other than 1, 2 or 3 match no Case. They leave InvoiceIssuerType empty and
        ' facturaSustituye False.
        Select Case Tipoemisor
            Case 1
                XMLW.WriteString("EM")
                facturaSustituye = False
            Case 2
                XMLW.WriteString("RE")
                facturaSustituye = False
            Case 3
                XMLW.WriteString("TE")
                facturaSustituye = True
        End Select
        XMLW.WriteEndElement()

        ' Only issuer type 3 ("TE") writes the ThirdParty block.
        If facturaSustituye = True Then
            XMLW.WriteStartElement("ThirdParty")
            XMLW.WriteStartElement("TaxIdentification")
            XMLW.WriteStartElement("PersonTypeCode")
            XMLW.WriteString("Tipo de persona")
            XMLW.WriteEndElement()
            XMLW.WriteStartElement("ResidenceTypeCode")
            XMLW.WriteString("Tipo de residencia")
            XMLW.WriteEndElement()
            XMLW.WriteStartElement("TaxIdentificationNumber")
            XMLW.WriteString("NIF/CIF")
            XMLW.WriteEndElement()
            XMLW.WriteEndElement()
            XMLW.WriteEndElement()
        End If

        ' With Modalidad True, the Batch element still uses this single invoice's number and
        ' Importe for all three totals.
        If Modalidad = True Then

            XMLW.WriteStartElement("Batch")

            XMLW.WriteStartElement("BatchIdentifier")
            XMLW.WriteString(Emp.NIF & NumFactura)
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("InvoicesCount")
            XMLW.WriteString("Número de facturas")
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("TotalInvoicesAmount")
            XMLW.WriteStartElement("TotalAmount")
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()
            'Optativo
            If eqInEur = True Then
                XMLW.WriteStartElement("EquivalentInEuros")
                XMLW.WriteString("Cantidad")
                XMLW.WriteEndElement()
            End If
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("TotalOutstandingAmount")
            XMLW.WriteStartElement("TotalAmount")
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()
            'Optativo
            If eqInEur = True Then
                XMLW.WriteStartElement("EquivalentInEuros")
                XMLW.WriteString("Cantidad")
                XMLW.WriteEndElement()
            End If
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("TotalExecutableAmount")
            XMLW.WriteStartElement("TotalAmount")
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()
            'Optativo
            If eqInEur = True Then
                XMLW.WriteStartElement("EquivalentInEuros")
                XMLW.WriteString("Cantidad")
                XMLW.WriteEndElement()
            End If

            XMLW.WriteEndElement() 'Cierre TotalExecutableAmount

            XMLW.WriteStartElement("InvoiceCurrencyCode")
            XMLW.WriteString("Codigo de la moneda")
            XMLW.WriteEndElement()

            XMLW.WriteEndElement()

        Else

            ' Single-invoice batch: InvoicesCount is "1", and TotalInvoicesAmount,
            ' TotalOutstandingAmount and TotalExecutableAmount all equal Importe.
            XMLW.WriteStartElement("Batch")

            XMLW.WriteStartElement("BatchIdentifier")
            ' The batch identifier is the company tax number followed directly by the invoice
            ' number, with no separator.
            XMLW.WriteString(Emp.NIF & NumFactura)
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("InvoicesCount")
            XMLW.WriteString("1")
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("TotalInvoicesAmount")
            XMLW.WriteStartElement("TotalAmount")
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()
            'Optativo
            If eqInEur = True Then
                XMLW.WriteStartElement("EquivalentInEuros")
                XMLW.WriteString("Cantidad")
                XMLW.WriteEndElement()
            End If
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("TotalOutstandingAmount")
            XMLW.WriteStartElement("TotalAmount")
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()
            'Optativo
            If eqInEur = True Then
                XMLW.WriteStartElement("EquivalentInEuros")
                XMLW.WriteString("Cantidad")
                XMLW.WriteEndElement()
            End If
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("TotalExecutableAmount")
            XMLW.WriteStartElement("TotalAmount")
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()
            'Optativo
            If eqInEur = True Then
                XMLW.WriteStartElement("EquivalentInEuros")
                XMLW.WriteString("Cantidad")
                XMLW.WriteEndElement()
            End If
            XMLW.WriteEndElement() 'Cierre TotalExecutableAmount

            XMLW.WriteStartElement("InvoiceCurrencyCode")
            XMLW.WriteString("EUR")
            XMLW.WriteEndElement()
            XMLW.WriteEndElement()

        End If

    End Sub

    ''' <summary>
    ''' Writes SellerParty (seller True) or BuyerParty (seller False). It classifies the party from
    ''' the first character of its tax number, writes TaxIdentification, adds the buyer's three
    ''' administrative centres, and delegates the name, address and contact details to CrearPersona.
    ''' CrearPersona also closes the party element. This method has no Try, so an exception here
    ''' reaches the constructor's Catch.
    ''' </summary>
    Private Sub CrearPartes(ByVal seller As Boolean, ByRef XMLW As XmlTextWriter)

        Dim coincidenciaCIF As Boolean = True
        Dim ResidenceType As String = ""
        Dim isJuridica As Boolean = True
        Dim Administrative As Boolean = False
        Dim DireccionDetallada As Boolean = False

        ' The seller's number comes from Empresa. The buyer's number comes from ReciboGrafico.NIF
        ' for this invoice.
        Dim CIF As String = ""

        If seller = True Then
            CIF = Emp.NIF
        Else
            ' ExecuteScalar returns Nothing when no ReciboGrafico row matches. That is the case
            ' tested below.
            sql = "SELECT NIF FROM ReciboGrafico WHERE NumFactura = @Factura"
            cmd = New SqlCommand(sql, db)
            cmd.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = NumFactura
            CIF = cmd.ExecuteScalar
            ' Exits before any party element is written. The constructor stops at its next
            ' errorGen check.
            If CIF Is Nothing Then
                errorGen = True
                MessageBox.Show("Falta el NIF del cliente en la factura " + NumFactura)
                Exit Sub
            End If
        End If

        'El tema sobre si la persona Es o No Residente, en la base de datos lo asigno como manejándolo con el CIF o NIF 
        'La primera letra del CIF:
        'N=Residente, pero no sé a ciencia cierta si el condicionante no está realmente en el último dígito. 
        'Ahí radica mi duda, pero tal como está en mi base de datos está manejado con la letra del principio.
        '01 Residente en España oriunda de España
        '02 Residente en España oriunda de un estado miembro de la UE
        '03 Residente en España oriunda de un país del que no es miembro de la UE
        '04 Residente en España oriunda de un estado no definido (?).

        'Number es Numérico
        'CCNumber es Número en Caracteres
        'CCInt es Caracter
        'Los primeros 5 dígitos hablan sobre el tipo de tercero:
        'Desde el 30000 al 39999 que tenga el CCNumber las letras "SA" en la mirad del número son los abonados
        'Si abren la base de datos y miran en el último campo de ABONADOS se puede ver la casuística.
        '30000 SA
        '35000 CV
        '40000 SL
        '41000 SRL
        '45000 SLL
        '50000 SC
        '60000 BDE Banco de España SAREB
        '64000 CC Caja de Ahorros de Murcia.

        Dim cifnumA As String = CIF.Substring(0, 1).ToUpper

        ' Classification by first character: a digit gives F and R, X or Y gives F and U, N or W
        ' gives J and U, and anything else gives J and R. For example, "B12345678" becomes a legal
        ' entity resident in Spain. An empty number makes Substring throw before this test.
        If cifnumA >= "0" AndAlso cifnumA <= "9" Then ' Plazas donde el CIF es NIF Y Residente
            isJuridica = False
            coincidenciaCIF = True
        ElseIf cifnumA = "X" OrElse cifnumA = "Y" Then 'Para extranjeros con NIE y Residente
            isJuridica = False
            coincidenciaCIF = False
        ElseIf cifnumA = "N" OrElse cifnumA = "W" Then 'Para extranjeros no residentes
            isJuridica = True
            coincidenciaCIF = False
        Else
            isJuridica = True 'Empresas - CIF
            coincidenciaCIF = True
        End If

        ' coincidenciaCIF also becomes the spain argument of CrearDireccion. "R" parties get
        ' AddressInSpain, and "U" parties get OverseasAddress.
        If coincidenciaCIF = True Then
            ResidenceType = "R"
        Else
            ResidenceType = "U"
        End If


        If seller = True Then
            XMLW.WriteStartElement("SellerParty")
        Else
            XMLW.WriteStartElement("BuyerParty")
        End If
        XMLW.WriteStartElement("TaxIdentification")
        XMLW.WriteStartElement("PersonTypeCode")
        XMLW.WriteString(IIf(isJuridica, "J", "F"))
        XMLW.WriteEndElement()
        XMLW.WriteStartElement("ResidenceTypeCode")
        XMLW.WriteString(ResidenceType)
        XMLW.WriteEndElement()
        XMLW.WriteStartElement("TaxIdentificationNumber")
        ' "ES" is always prefixed, so "B12345678" is written as "ESB12345678" whatever residence
        ' type was chosen.
        XMLW.WriteString("ES" & CIF)
        XMLW.WriteEndElement()
        XMLW.WriteEndElement()

        If Administrative = True Then
            XMLW.WriteStartElement("PartyIdentification")
            XMLW.WriteEndElement()
        End If

        'Organismos
        If DireccionDetallada = True Then
            XMLW.WriteStartElement("AdministrativeCentres")
            For X As Integer = 0 To 1
                XMLW.WriteStartElement("AdministrativeCentre")

                Dim IsCentreCode As Boolean = False
                If IsCentreCode = True Then
                    XMLW.WriteStartElement("CentreCode")
                    XMLW.WriteEndElement()
                End If

                Dim IsRoleCode As Boolean = False
                If IsRoleCode = True Then
                    XMLW.WriteStartElement("RoleTypeCode")
                    XMLW.WriteEndElement()
                End If

                Dim IsName As Boolean = False
                If IsName = True Then
                    XMLW.WriteStartElement("Name")
                    XMLW.WriteEndElement()
                End If

                Dim isFSurname As Boolean = False
                If isFSurname = True Then
                    XMLW.WriteStartElement("FirstSurname")
                    XMLW.WriteEndElement()
                End If

                Dim isSSurname As Boolean = False
                If isSSurname = True Then
                    XMLW.WriteStartElement("SecondSurname")
                    XMLW.WriteEndElement()
                End If

                'Crear Dirección Administrativa
                CrearDireccion(seller, coincidenciaCIF, XMLW)

                If seller = True Then
                    CrearDetallesContacto(XMLW, seller)
                End If
                If seller = False Then
                    CrearDetallesContacto(XMLW, seller, True)
                End If

                Dim PhysicalGLN As Boolean = False
                If PhysicalGLN = True Then
                    XMLW.WriteStartElement("PhysicalGLN")
                    XMLW.WriteEndElement()
                End If

                Dim LogicalOperationalPointGLN As Boolean = False
                If LogicalOperationalPointGLN = True Then
                    XMLW.WriteStartElement("LogicalOperationalPoint")
                    XMLW.WriteEndElement()
                End If

                Dim CentreDescription As Boolean = False
                If CentreDescription = True Then
                    XMLW.WriteStartElement("CentreDescription")
                    XMLW.WriteEndElement()
                End If

                XMLW.WriteEndElement()
            Next
            XMLW.WriteEndElement()
        End If

        'Centros administrativos (DIR3) del cliente
        If seller = False Then
            ' The buyer's DIR3 codes are looked up by company and by the subscriber's
            ' FacturaElectronicaManual code. With no row, errorGen is set and the method exits
            ' with BuyerParty still open, which the constructor abandons.
            sql = "SELECT * FROM FacturaElectronicaTextos WHERE Empresa=@Empresa AND Codigo=@Codigo"
            cmd = New SqlCommand(sql, db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@Codigo", SqlDbType.Int).Value = dtAbonados(0)("FacturaElectronicaManual")
            da = New SqlDataAdapter(cmd)
            Dim dtTextos As New DataTable
            da.Fill(dtTextos)
            If dtTextos.Rows.Count = 0 Then
                errorGen = True
                MessageBox.Show("El cliente de la factura " + NumFactura + " no tiene registrados sus códigos de DIR3 en la base de datos. La factura no es válida sin ellos.")
                Exit Sub
            End If

            XMLW.WriteStartElement("AdministrativeCentres")
            ' Three centres are written. The code, the role and the description for centre i are
            ' taken from index i of the three arrays, so all three arrays must stay numCentros
            ' long. Role 01 pairs with the accounting office, 02 with the managing body and 03
            ' with the processing unit.
            Dim numCentros As Integer = 3
            Dim codigosCentro() As String = {dtTextos(0)("OficinaContableAbreviado").ToString, dtTextos(0)("OrganosGestorAbreviado").ToString, dtTextos(0)("UnidadTramitadoraAbreviado").ToString}
            Dim rolesCentro() As String = {"01", "02", "03"}
            Dim descripcionesCentro() As String = {"Oficina Contable", "Órgano Gestor", "Unidad Tramitadora"}
            For centro As Integer = 0 To numCentros - 1
                XMLW.WriteStartElement("AdministrativeCentre")

                XMLW.WriteStartElement("CentreCode")
                XMLW.WriteString(codigosCentro(centro))
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("RoleTypeCode")
                XMLW.WriteString(rolesCentro(centro))
                XMLW.WriteEndElement()

                ' Each centre repeats the buyer's billing address, because suministro is left
                ' False. ReciboGrafico is therefore queried once per centre.
                CrearDireccion(seller, coincidenciaCIF, XMLW)

                XMLW.WriteStartElement("CentreDescription")
                XMLW.WriteString(descripcionesCentro(centro))
                XMLW.WriteEndElement()

                XMLW.WriteEndElement()
            Next
            XMLW.WriteEndElement()
        End If

        'Crear Persona
        CrearPersona(seller, isJuridica, coincidenciaCIF, XMLW)

        'Cerrar Partes
        XMLW.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Writes the single Invoice element in schema order: header, issue data, taxes, totals, lines,
    ''' payment details and additional data. The whole body sits in one Try. Any exception sets
    ''' errorGen, so a bad value anywhere, such as a NULL date or amount, cancels the file through
    ''' the constructor.
    ''' </summary>
    Private Sub CrearCuerpoFacturas(ByRef XMLW As XmlTextWriter)
        Try
            Dim impuestos_retenidos As Boolean = False
            Dim IsLegislacion As Boolean = False
            Dim Items_No_Grabados As Boolean = False
            Dim IsSerieNumber As Boolean = False
            Dim LanguageName As Boolean = False
            XMLW.WriteStartElement("Invoice")

            XMLW.WriteStartElement("InvoiceHeader")

            XMLW.WriteStartElement("InvoiceNumber")
            XMLW.WriteString(NumFactura)
            XMLW.WriteEndElement()

            If IsSerieNumber Then
                XMLW.WriteStartElement("InvoiceSeriesCode")
                XMLW.WriteString("Numero de serie de factura")
                XMLW.WriteEndElement()
            End If

            ' Fixed codes: every invoice from this class is written with the same document type
            ' and class.
            XMLW.WriteStartElement("InvoiceDocumentType")
            XMLW.WriteString("FC")
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("InvoiceClass")
            XMLW.WriteString("OO")
            XMLW.WriteEndElement()

            XMLW.WriteEndElement()

            XMLW.WriteStartElement("InvoiceIssueData")

            ' A NULL issue date sets errorGen and leaves early with elements still open. The
            ' constructor then abandons the document.
            If dtFact(0)("Fecha") Is DBNull.Value Then
                errorGen = True
                MessageBox.Show("Falla la fecha de la factura " + NumFactura)
                Exit Sub
            End If
            XMLW.WriteStartElement("IssueDate")
            ' The column value is parsed from its string form and rewritten as ISO yyyy-MM-dd,
            ' whatever format the database returns.
            XMLW.WriteString(DateTime.Parse(dtFact(0)("Fecha")).ToString("yyyy-MM-dd"))
            XMLW.WriteEndElement()

            Dim isOperationDate As Boolean = False
            If isOperationDate Then
                XMLW.WriteStartElement("OperationDate")
                XMLW.WriteString(DateTime.Parse(dtFact(0)("FechaLectura")).ToString("yyyy-MM-dd"))
                XMLW.WriteEndElement()
            End If

            Dim isPlaceOfIssue As Boolean = False
            If isPlaceOfIssue Then
                XMLW.WriteStartElement("PlaceOfIssue")
                XMLW.WriteStartElement("PostCode")
                XMLW.WriteString(Emp.CP)
                XMLW.WriteEndElement()
                Dim isPlaceOfIssueDescription As Boolean = False
                If isPlaceOfIssueDescription Then
                    XMLW.WriteStartElement("PlaceOfIssueDescription")
                    XMLW.WriteString(Emp.Domicilio)
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement()
            End If

            ' The invoicing period runs from the previous reading date to the current reading
            ' date. A NULL in either makes DateTime.Parse throw, which ends in errorGen.
            XMLW.WriteStartElement("InvoicingPeriod")
            XMLW.WriteStartElement("StartDate")
            XMLW.WriteString(DateTime.Parse(dtFact(0)("FechaLecturaAnt")).ToString("yyyy-MM-dd"))
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("EndDate")
            XMLW.WriteString(DateTime.Parse(dtFact(0)("FechaLectura")).ToString("yyyy-MM-dd"))
            XMLW.WriteEndElement()
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("InvoiceCurrencyCode")
            XMLW.WriteString("EUR")
            XMLW.WriteEndElement()

            'No hay tipo de cambio, no se pone nada
            Dim exchangeType As Boolean = False
            If exchangeType Then
                XMLW.WriteStartElement("ExchangeRateDetails")
                XMLW.WriteStartElement("ExchangeRate")
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("ExchangeRateDate")
                XMLW.WriteEndElement()
                XMLW.WriteEndElement()
            End If

            XMLW.WriteStartElement("TaxCurrencyCode")
            XMLW.WriteString("EUR")
            XMLW.WriteEndElement()

            'Factura Electronica Manual: select * from audi_idiomas
            'contiene que codigo idioma del electronica manual corresponde a cada idioma
            'en FacturaElectronicaTextos se pueden ver los textos de cada comunidad en cada idioma.

            XMLW.WriteStartElement("LanguageName")

            ' The subscriber's Corte letter, compared in upper case, selects the language code.
            ' Any other letter or a NULL writes an empty LanguageName.
            Select Case dtAbonados(0)("Corte").ToString.ToUpper
                Case "E"
                    XMLW.WriteString("es")
                Case "C"
                    XMLW.WriteString("ca")
                Case "G"
                    XMLW.WriteString("ga")
                Case "I"
                    XMLW.WriteString("en")
            End Select
            XMLW.WriteEndElement()

            XMLW.WriteEndElement()

            Dim Impuesto_Hidrocarburo As Double = 0
            Dim IH_Aplicado As Boolean = False
            Dim TipoImpuestoAplicado As String

            If Me.IHIndependiente = 0 Then
            End If
            If Not IsDBNull(dtFact(0)("ImporteImpuestoHidrocarburo")) Then
                Impuesto_Hidrocarburo = Double.Parse(dtFact(0)("ImporteImpuestoHidrocarburo").ToString)
                IH_Aplicado = True
            End If


            ' With no second tax group (Base2, IVA2 and Cuota2 all NULL) the code is 01, IVA.
            ' Otherwise it is 02 (IPSI) for Ceuta or Melilla and 01 (IVA) elsewhere. The city
            ' test ignores case.
            If IsDBNull(dtFact(0)("Base2")) AndAlso IsDBNull(dtFact(0)("IVA2")) AndAlso IsDBNull(dtFact(0)("Cuota2")) Then
                TipoImpuestoAplicado = "01"
            Else
                'Preguntar por Ceuta y Melilla.
                If dtFact(0)("texto-ciudad").ToString.ToUpper = "CEUTA" Or dtFact(0)("texto-ciudad").ToString.ToUpper = "MELILLA" Then
                    TipoImpuestoAplicado = "02"
                Else
                    TipoImpuestoAplicado = "01"
                End If
            End If

            'CTC VARIABLES
            Dim tipoIVA As Double = Double.Parse(dtFact(0)("Iva").ToString)
            ' The IVA rate, quota and base come from ReciboGrafico Iva, ImporteIva and
            ' BaseImponible. A NULL becomes an empty string, and Double.Parse then throws, so the
            ' invoice is cancelled.
            Dim CuotaIva As Double = Double.Parse(dtFact(0)("ImporteIva").ToString)
            Dim BaseImponibleIva As Double = Double.Parse(dtFact(0)("BaseImponible").ToString)

            XMLW.WriteStartElement("TaxesOutputs")

            Dim ImpuestoHoy As Double
            Dim BaseImpuestoHoy As Double
            Dim TipoImpuestoHoy As Double

            ' IHIndependiente queries the database on every call. When it returns 1, the
            ' hydrocarbon tax is an invoice line built by Llenalineas and no separate tax entry is
            ' written. Otherwise it is written here as tax code 07 at rate 100.00, with the
            ' taxable base equal to the amount: 12.34 gives a base of (12.34 × 100) / 100 = 12.34
            ' and a tax of 12.34.
            If IHIndependiente = 1 Then
                'Separado.
                'NO SE HACE NADA.
                ImpuestoHoy = 0
                TipoImpuestoHoy = 0
                BaseImpuestoHoy = 0
            Else
                XMLW.WriteStartElement("Tax")
                XMLW.WriteStartElement("TaxTypeCode")
                XMLW.WriteString("07")
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("TaxRate")

                ' Parsed without a NULL check, so with IHIndependiente not 1, a NULL
                ' ImporteImpuestoHidrocarburo throws and the invoice is cancelled.
                ImpuestoHoy = Double.Parse(dtFact(0)("ImporteImpuestoHidrocarburo"))
                TipoImpuestoHoy = 100.0#
                XMLW.WriteString(TipoImpuestoHoy.ToString("F").Replace(",", "."))
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("TaxableBase")
                XMLW.WriteStartElement("TotalAmount")
                BaseImpuestoHoy = (ImpuestoHoy * 100) / TipoImpuestoHoy
                XMLW.WriteString(BaseImpuestoHoy.ToString("F").Replace(",", "."))
                XMLW.WriteEndElement()
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("TaxAmount")
                XMLW.WriteStartElement("TotalAmount")

                XMLW.WriteString(ImpuestoHoy.ToString("F").Replace(",", "."))
                XMLW.WriteEndElement()
                XMLW.WriteEndElement()
                'impuesto de hidrocarburos
                XMLW.WriteEndElement()
            End If
            'END CTC 

            'NORMAL.
            XMLW.WriteStartElement("Tax")
            ' The main tax entry. Its code comes from the Base2/IVA2/Cuota2 test above, and its
            ' rate, base and quota come straight from the invoice row rather than from the lines.
            XMLW.WriteStartElement("TaxTypeCode")
            XMLW.WriteString(TipoImpuestoAplicado)
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("TaxRate")
            XMLW.WriteString(tipoIVA.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("TaxableBase")
            XMLW.WriteStartElement("TotalAmount")
            XMLW.WriteString(BaseImponibleIva.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()

            'Optativo
            If eqInEur = True Then
                XMLW.WriteStartElement("EquivalentInEuros")
                XMLW.WriteEndElement()
            End If
            XMLW.WriteEndElement()


            XMLW.WriteStartElement("TaxAmount")
            XMLW.WriteStartElement("TotalAmount")
            XMLW.WriteString(CuotaIva.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()
            'Optativo
            If eqInEur = True Then
                XMLW.WriteStartElement("EquivalentInEuros")
                XMLW.WriteEndElement()
            End If
            XMLW.WriteEndElement()

            'Tipos Especiales... (Vacío, de momento, porque no se utiliza.)
            Dim IsSpecialTaxableBase As Boolean = False 'If Tipos Especiales Habrá
            If IsSpecialTaxableBase Then
                XMLW.WriteStartElement("SpecialTaxableBase")
                XMLW.WriteStartElement("TotalAmount")
                XMLW.WriteEndElement()
                'Optativo
                If eqInEur = True Then
                    XMLW.WriteStartElement("EquivalentInEuros")
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement()
            End If

            Dim IsTaxAmount As Boolean = False 'If Tipos Especiales Habrá
            If IsTaxAmount = True Then
                XMLW.WriteStartElement("SpecialTaxAmount")
                XMLW.WriteStartElement("TotalAmount")
                XMLW.WriteEndElement()
                'Optativo
                If eqInEur = True Then
                    XMLW.WriteStartElement("EquivalentInEuros")
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement()
            End If

            Dim IsEquivalenceSurcharge As Boolean = False
            If IsEquivalenceSurcharge = True Then
                XMLW.WriteStartElement("EquivalenceSurcharge")
                XMLW.WriteEndElement()
            End If

            Dim IsEquivalenceSurchargeAmount As Boolean = False
            If IsEquivalenceSurchargeAmount = True Then
                XMLW.WriteStartElement("EquivalenceSurchargeAmount")
                XMLW.WriteStartElement("TotalAmount")
                XMLW.WriteEndElement()
                'Optativo
                If eqInEur = True Then
                    XMLW.WriteStartElement("EquivalentInEuros")
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement()
            End If

            XMLW.WriteEndElement() 'Cierre globales

            XMLW.WriteEndElement() 'Taxes output

            'IMPUESTOS RETENIDOS (VACÍO: No se hacen).
            If impuestos_retenidos Then
                XMLW.WriteStartElement("TaxesWithheld")
                XMLW.WriteStartElement("Tax")
                XMLW.WriteStartElement("TaxTypeCode")
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("TaxRate")
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("TaxableBase")
                XMLW.WriteStartElement("TotalAmount")
                XMLW.WriteEndElement()
                'Optativo
                If eqInEur = True Then
                    XMLW.WriteStartElement("EquivalentInEuros")
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("TaxAmount")
                XMLW.WriteStartElement("TotalAmount")
                XMLW.WriteEndElement()
                'Optativo
                If eqInEur = True Then
                    XMLW.WriteStartElement("EquivalentInEuros")
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement()
                XMLW.WriteEndElement()
                XMLW.WriteEndElement()
            End If

            ' TotalGrossAmount is the sum of the line gross amounts computed by Llenalineas.
            XMLW.WriteStartElement("InvoiceTotals")
            XMLW.WriteStartElement("TotalGrossAmount")
            XMLW.WriteString(totalimporteBruto.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()

            Dim GeneralDiscounts As Boolean = False
            If GeneralDiscounts Then
                XMLW.WriteStartElement("GeneralDiscounts")
                XMLW.WriteStartElement("Discount")
                XMLW.WriteStartElement("DiscountReason")
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("DiscountRate")
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("DiscountAmount")
                XMLW.WriteEndElement()
                XMLW.WriteEndElement()
                XMLW.WriteEndElement()
            End If

            ' With IHIndependiente not 1, a non-NULL meter rental (talqreac) is reported as a
            ' general surcharge with six decimals. With 1, Llenalineas has already made it an
            ' invoice line, so it is left out here to avoid counting it twice.
            If Me.IHIndependiente = 1 Then
            Else
                If Not IsDBNull(dtFact(0)("talqreac")) Then
                    XMLW.WriteStartElement("GeneralSurcharges")
                    XMLW.WriteStartElement("Charge")
                    XMLW.WriteStartElement("ChargeReason")
                    XMLW.WriteString("Alquiler de contador")
                    XMLW.WriteEndElement()

                    XMLW.WriteStartElement("ChargeAmount")
                    XMLW.WriteString(Double.Parse(dtFact(0)("talqreac")).ToString("F06").Replace(",", "."))
                    XMLW.WriteEndElement()
                    XMLW.WriteEndElement()
                    XMLW.WriteEndElement()
                End If
            End If

            Dim IsTotalGeneralDiscounts As Boolean = False
            If IsTotalGeneralDiscounts Then
                XMLW.WriteStartElement("TotalGeneralDiscounts")
                XMLW.WriteEndElement()
            Else
                ' IsTotalGeneralDiscounts is False, so this branch always writes a zero discount
                ' total, matching the GeneralDiscounts block that is never written.
                XMLW.WriteStartElement("TotalGeneralDiscounts")
                XMLW.WriteString("0.00")
                XMLW.WriteEndElement()
            End If

            Dim IsTotalGeneralSurcharges As Boolean = False

            ' Mirrors the surcharge condition above, so TotalGeneralSurcharges is 0.00 exactly
            ' when no Charge element was written.
            If IsDBNull(dtFact(0)("talqreac")) OrElse Me.IHIndependiente = 1 Then
                XMLW.WriteStartElement("TotalGeneralSurcharges")
                XMLW.WriteString("0.00")
                XMLW.WriteEndElement()
            Else
                XMLW.WriteStartElement("TotalGeneralSurcharges")
                XMLW.WriteString(Double.Parse(dtFact(0)("talqreac")).ToString("F").Replace(",", "."))
                XMLW.WriteEndElement()
            End If

            XMLW.WriteStartElement("TotalGrossAmountBeforeTaxes")
            ' Gross before taxes = line total + meter rental, e.g. 100.00 + 3.50 = 103.50; a NULL
            ' rental, or one already written as an invoice line, adds 0.
            XMLW.WriteString((totalimporteBruto + If(IsDBNull(dtFact(0)("talqreac")) OrElse Me.IHIndependiente = 1, 0, Double.Parse(dtFact(0)("talqreac")))).ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()

            ' The IVA quota plus the hydrocarbon tax written above. For example, 21.00 + 12.34
            ' gives "33.34". ImpuestoHoy is 0 when the hydrocarbon tax is an independent line.
            XMLW.WriteStartElement("TotalTaxOutputs")
            XMLW.WriteString((CuotaIva + ImpuestoHoy).ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("TotalTaxesWithheld")
            XMLW.WriteString("0.00")
            XMLW.WriteEndElement()

            ' InvoiceTotal, TotalOutstandingAmount and TotalExecutableAmount are all Importe. None
            ' of them is recomputed from the gross, surcharge and tax figures above.
            XMLW.WriteStartElement("InvoiceTotal")
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()

            Dim IsisSubsidies As Boolean = False

            If IsisSubsidies Then
                XMLW.WriteStartElement("Subsidies")

                'Que es un for: por si tuviera varias lineas.
                For m As Integer = 0 To 1
                    XMLW.WriteStartElement("Subsidy")
                    XMLW.WriteStartElement("SubsidyDescription")
                    XMLW.WriteEndElement()

                    Dim ispubr As Boolean = False
                    If ispubr = True Then
                        XMLW.WriteStartElement("SubsidyRate")
                        XMLW.WriteEndElement()
                    End If

                    XMLW.WriteStartElement("SubsidyAmount")
                    XMLW.WriteEndElement()

                    XMLW.WriteEndElement()
                Next

                XMLW.WriteEndElement()
            End If

            Dim isPaymentOnAccount As Boolean = False
            If isPaymentOnAccount Then
                XMLW.WriteStartElement("PaymentsOnAccount")

                'que es un for por si tuviera varias lineas.
                For u As Integer = 0 To 1
                    XMLW.WriteStartElement("PaymentOnAccount")
                    XMLW.WriteStartElement("PaymentOnAccountDate")
                    XMLW.WriteEndElement()

                    XMLW.WriteStartElement("PaymentOnAccount")
                    XMLW.WriteEndElement()

                    XMLW.WriteEndElement()
                Next

                XMLW.WriteEndElement()
            End If

            Dim isReimbursableExpense As Boolean = False
            If isReimbursableExpense = True Then
                XMLW.WriteStartElement("ReimbursableExpenses")

                'Que es un for por si hubiera varias lineas
                For x As Integer = 0 To 1
                    XMLW.WriteStartElement("ReimbursableExpenses")

                    Dim isReimbursableExpensesSeller As Boolean = False
                    If isReimbursableExpensesSeller = True Then
                        XMLW.WriteStartElement("ReimbursableExpensesSellerParty")
                        XMLW.WriteStartElement("PersonTypeCode")
                        XMLW.WriteEndElement()

                        XMLW.WriteStartElement("ResidenceTypeCode")
                        XMLW.WriteEndElement()

                        XMLW.WriteStartElement("TaxIdentificationNumber")
                        XMLW.WriteEndElement()

                        XMLW.WriteEndElement()
                    End If

                    Dim isReimbursableExpensesBuyer As Boolean = False
                    If isReimbursableExpensesBuyer = True Then
                        XMLW.WriteStartElement("ReimbursableExpensesBuyerParty")
                        XMLW.WriteStartElement("PersonTypeCode")
                        XMLW.WriteEndElement()

                        XMLW.WriteStartElement("ResidenceTypeCode")
                        XMLW.WriteEndElement()

                        XMLW.WriteStartElement("TaxIdentificationNumber")
                        XMLW.WriteEndElement()

                        XMLW.WriteEndElement()
                    End If

                    Dim ReimbursableExpensesIssueDate As Boolean = False
                    If ReimbursableExpensesIssueDate Then
                        XMLW.WriteStartElement("IssueDate")
                        XMLW.WriteEndElement()
                    End If

                    Dim ReimbursableExpensesInvoiceNumber As Boolean = False
                    If ReimbursableExpensesInvoiceNumber Then
                        XMLW.WriteStartElement("InvoiceNumber")
                        XMLW.WriteEndElement()
                    End If

                    If IsSerieNumber Then
                        XMLW.WriteStartElement("InvoiceSeriesCode")
                        XMLW.WriteEndElement()
                    End If

                    XMLW.WriteStartElement("ReimbursableExpensesAmount")
                    XMLW.WriteEndElement()

                    XMLW.WriteEndElement()
                Next

                XMLW.WriteEndElement()
            End If

            Dim isTotalFinancialExpenses As Boolean = False
            If isTotalFinancialExpenses Then
                XMLW.WriteStartElement("TotalFinancialExpenses")
                XMLW.WriteEndElement()
            End If

            XMLW.WriteStartElement("TotalOutstandingAmount")
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()

            Dim IsTotalPaymentsOnAccount As Boolean = False
            If IsTotalPaymentsOnAccount Then
                XMLW.WriteStartElement("TotalPaymentsOnAccount")
                XMLW.WriteEndElement()
            End If

            Dim isAmountsWithheld As Boolean = False
            If isAmountsWithheld Then
                XMLW.WriteStartElement("AmountsWithheld")
                XMLW.WriteStartElement("WithholdingReason")
                XMLW.WriteEndElement()

                Dim tieneretenidos As Boolean = False
                If tieneretenidos = True Then
                    XMLW.WriteStartElement("WithholdingRate")
                    XMLW.WriteEndElement()
                End If

                XMLW.WriteStartElement("WithholdingAmount")
                XMLW.WriteEndElement()

                XMLW.WriteEndElement()
            End If

            XMLW.WriteStartElement("TotalExecutableAmount")
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()

            Dim IsTotalReimbursableExpenses As Boolean = False
            If IsTotalReimbursableExpenses Then
                XMLW.WriteStartElement("TotalReimbursableExpenses")
                XMLW.WriteEndElement()
            End If

            ' Closes InvoiceTotals. Items must follow it in the schema order.
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("Items")

            ' One InvoiceLine per dtLineas row, in the order Llenalineas added them.
            For Each dr In dtLineas.Rows
                XMLW.WriteStartElement("InvoiceLine")
                ' A non-empty subscriber Referenciaext2 is repeated as FileReference on every
                ' line.
                If Not dtAbonados(0)("Referenciaext2") Is DBNull.Value Then
                    If dtAbonados(0)("Referenciaext2") <> "" Then
                        XMLW.WriteStartElement("FileReference")
                        XMLW.WriteString(dtAbonados(0)("Referenciaext2"))
                        XMLW.WriteEndElement()
                    End If
                End If

                XMLW.WriteStartElement("ItemDescription")
                XMLW.WriteString(dr(0))
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("Quantity")
                ' Cantidad is parsed without a NULL check. A line whose quantity is NULL throws
                ' here and cancels the invoice.
                XMLW.WriteString((Double.Parse(dr(2))).ToString("F").Replace(",", "."))
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("UnitPriceWithoutTax")
                ' A NULL or non-numeric unit price is written as "0.000000" instead of failing.
                If Not dr(3) Is DBNull.Value Then
                    If IsNumeric(dr(3)) Then
                        XMLW.WriteString((Double.Parse(dr(3))).ToString("F06").Replace(",", "."))
                    Else
                        XMLW.WriteString("0.000000")
                    End If
                Else
                    XMLW.WriteString("0.000000")
                End If
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("TotalCost")
                XMLW.WriteString(Double.Parse(dr(4)).ToString("F06").Replace(",", "."))

                XMLW.WriteEndElement()

                Dim importeBrutoLinea As Double

                ' Only rows given a discount amount in Llenalineas carry DtoImp, and in the code
                ' shown that is only the consumption line with a discount text. Column 5 supplies
                ' the reason.
                If Not IsNothing(dr(6)) Then
                    If Not IsDBNull(dr(6)) Then
                        XMLW.WriteStartElement("DiscountsAndRebates")
                        XMLW.WriteStartElement("Discount")
                        XMLW.WriteStartElement("DiscountReason")
                        XMLW.WriteString(dr(5))
                        XMLW.WriteEndElement()

                        Dim IsDiscountRate As Boolean = False
                        If IsDiscountRate Then
                            XMLW.WriteStartElement("DiscountRate")
                            XMLW.WriteEndElement()
                        End If

                        Dim DiscountAmount As Double = Double.Parse(dr(6))

                        XMLW.WriteStartElement("DiscountAmount")
                        XMLW.WriteString(DiscountAmount.ToString("F06").Replace(",", "."))

                        XMLW.WriteEndElement()
                        XMLW.WriteEndElement()
                        XMLW.WriteEndElement()
                    End If
                End If

                ' The gross line amount is the ImporteBruto column, which is Total minus any
                ' discount. For example, 50.00 - 5.00 is written as "45.000000".
                importeBrutoLinea = Double.Parse(dr(7))

                XMLW.WriteStartElement("GrossAmount")
                XMLW.WriteString(importeBrutoLinea.ToString("F06").Replace(",", "."))
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("TaxesOutputs")
                XMLW.WriteStartElement("Tax")
                XMLW.WriteStartElement("TaxTypeCode")

                ' With independent hydrocarbon tax, each line is taxed at the invoice IVA rate:
                ' 45.00 × 21 / 100 gives "9.45". Otherwise each line gets code 07 with rate
                ' Impuesto × Coeficiente, for example 21 × 1 gives "21.00", and the amount is
                ' gross × rate / 100.
                If IHIndependiente = 1 Then
                    XMLW.WriteString(TipoImpuestoAplicado)
                    XMLW.WriteEndElement()

                    XMLW.WriteStartElement("TaxRate")
                    XMLW.WriteString(tipoIVA.ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement()

                    XMLW.WriteStartElement("TaxableBase")
                    XMLW.WriteStartElement("TotalAmount")
                    XMLW.WriteString(importeBrutoLinea.ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement()
                    'Optativo
                    If eqInEur = True Then
                        XMLW.WriteStartElement("EquivalentInEuros")
                        XMLW.WriteEndElement()
                    End If
                    XMLW.WriteEndElement()

                    XMLW.WriteStartElement("TaxAmount")
                    XMLW.WriteStartElement("TotalAmount")

                    ' Both branches leave TaxAmount and its TotalAmount open. The shared
                    ' WriteEndElement calls after End If close them.
                    XMLW.WriteString((importeBrutoLinea * tipoIVA / 100).ToString("F").Replace(",", "."))

                Else
                    XMLW.WriteString("07")
                    XMLW.WriteEndElement()

                    XMLW.WriteStartElement("TaxRate")
                    Dim iva_linea As Double = Double.Parse(dtFact(0)("Impuesto")) * Double.Parse(dtFact(0)("Coeficiente"))
                    XMLW.WriteString(iva_linea.ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement()

                    XMLW.WriteStartElement("TaxableBase")
                    XMLW.WriteStartElement("TotalAmount")
                    XMLW.WriteString(importeBrutoLinea.ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement()
                    'Optativo
                    If eqInEur = True Then
                        XMLW.WriteStartElement("EquivalentInEuros")
                        XMLW.WriteEndElement()
                    End If
                    XMLW.WriteEndElement()

                    XMLW.WriteStartElement("TaxAmount")
                    XMLW.WriteStartElement("TotalAmount")
                    XMLW.WriteString((importeBrutoLinea * iva_linea / 100).ToString("F").Replace(",", "."))

                End If

                ' These close, in order, TotalAmount, TaxAmount, Tax and then TaxesOutputs, for
                ' whichever branch ran.
                XMLW.WriteEndElement()
                XMLW.WriteEndElement()
                XMLW.WriteEndElement()

                XMLW.WriteEndElement()

                ' Always True, so every line repeats the invoice's reading period as its
                ' LineItemPeriod.
                Dim IsLineItemPeriod As Boolean = True
                If IsLineItemPeriod = True Then
                    XMLW.WriteStartElement("LineItemPeriod")
                    XMLW.WriteStartElement("StartDate")

                    XMLW.WriteString(DateTime.Parse(dtFact(0)("FechaLecturaAnt")).ToString("yyy-MM-dd"))
                    XMLW.WriteEndElement()

                    XMLW.WriteStartElement("EndDate")

                    XMLW.WriteString(DateTime.Parse(dtFact(0)("FechaLectura")).ToString("yyy-MM-dd"))

                    XMLW.WriteEndElement()
                    XMLW.WriteEndElement()
                End If

                ' Closes InvoiceLine. The closing calls above must match the opening calls one for
                ' one, or later lines nest inside this one.
                XMLW.WriteEndElement()

            Next

            XMLW.WriteEndElement()

            'Metodo de Pago.
            Try
                ' Payment details are written only when the subscriber has a FormaPagoFacturaE
                ' value. Any exception from that path is discarded here, so it never cancels the
                ' invoice.
                If dtAbonados(0)("FormaPagoFacturaE") Is DBNull.Value Then
                Else
                    DetallesDePago(XMLW)
                End If
            Catch
            End Try
            'Detalle De Pagos.

            'Ley Antifraude - Legislacion.
            If IsLegislacion = True Then
                XMLW.WriteStartElement("LegalLiterals")
                Dim ArrLegal As Integer = 1
                If ArrLegal > 0 Then
                    For LL As Integer = 0 To ArrLegal

                        XMLW.WriteStartElement("LegalReference")

                        XMLW.WriteEndElement()
                    Next
                End If
                XMLW.WriteEndElement()
            End If

            'Datos Adicionales.
            Dim IsAdditionalData As Boolean = False
            ' IsAdditionalData is False, so this test passes and AdditionalData is always written.
            If IsAdditionalData = False Then
                XMLW.WriteStartElement("AdditionalData")

                Dim IsRelatedInvoice As Boolean = False
                Dim IsRelatedDocuments As Boolean = False

                If IsRelatedInvoice Then
                    XMLW.WriteStartElement("RelatedInvoice")
                    XMLW.WriteEndElement()
                End If

                If IsRelatedDocuments Then
                    XMLW.WriteStartElement("RelatedDocuments")

                    For RD = 0 To 1
                        XMLW.WriteStartElement("Attachment")

                        Dim isAttachCompAlgo As Boolean = False
                        If isAttachCompAlgo Then
                            XMLW.WriteStartElement("AttachmentCompressionAlgorithm")
                            XMLW.WriteEndElement()
                        End If

                        XMLW.WriteStartElement("AttachmentFormat")
                        XMLW.WriteEndElement()

                        Dim isAttachEncoding As Boolean = False
                        If isAttachEncoding Then
                            XMLW.WriteStartElement("AttachmentEncoding")
                            XMLW.WriteEndElement()
                        End If

                        Dim IsAttachDesc As Boolean = False
                        If IsAttachDesc Then
                            XMLW.WriteStartElement("AttachmentDescription")
                            XMLW.WriteEndElement()
                        End If

                        XMLW.WriteStartElement("AttachmentData")
                        XMLW.WriteEndElement()

                        XMLW.WriteEndElement()
                    Next

                    XMLW.WriteEndElement()

                End If

                'Fecha Conformidad.
                Dim yaHayFechaConformidad As Boolean = False

                ' The text combines the reading summary from CrearLecturas and the supply address
                ' from CrearDireccionSuminitro. Both must run first, because they fill the
                ' Lecturas and DireccionSuministro fields.
                XMLW.WriteStartElement("InvoiceAdditionalInformation")

                CrearLecturas()
                CrearDireccionSuminitro()


                ' CUPS comes first. " Expediente " and the contract id are added only when
                ' IdContrato is non-NULL and non-empty, and then the address and readings follow
                ' on separate lines.
                If Not dtFact(0)("IdContrato") Is DBNull.Value Then
                    If dtFact(0)("IdContrato") <> "" Then
                        Lecturas = dtFact(0)("CUPS") & " Expediente " & dtFact(0)("IdContrato") & vbNewLine & DireccionSuministro & vbNewLine & Lecturas
                    Else
                        Lecturas = dtFact(0)("CUPS") & vbNewLine & DireccionSuministro & vbNewLine & Lecturas
                    End If
                Else
                    Lecturas = dtFact(0)("CUPS") & vbNewLine & DireccionSuministro & vbNewLine & Lecturas
                End If

                ' Left caps the free text at 2500 characters and silently drops the rest.
                XMLW.WriteString(Left(Lecturas, 2500))
                XMLW.WriteEndElement()

                ' The utilities extension goes inside Extensions, after the additional information
                ' text.
                XMLW.WriteStartElement("Extensions")
                CrearExtensiones(XMLW)
                XMLW.WriteEndElement()

                XMLW.WriteEndElement()
            End If

            ' Closes Invoice. The Invoices wrapper is closed by the constructor.
            XMLW.WriteEndElement()
        Catch ex As Exception
            errorGen = True
        End Try
    End Sub

    ''' <summary>
    ''' Writes the utilities extension: supply data (CUPS, address, contract, distributor, tariff),
    ''' consumption breakdown, price breakdown and up to twelve months of history. It reads
    ''' FacturaPeaje and EmpresasDistribuidoras into the shared tables, but only row 0 of each is
    ''' used. Missing data either sets errorGen and returns, or throws into the Catch, which sets
    ''' errorGen.
    ''' </summary>
    Private Sub CrearExtensiones(ByRef XMLW As XmlTextWriter)
        Try

            sql = "SELECT * FROM FacturaPeaje WHERE Empresa=@Empresa AND Año=@Año AND Mes=@Mes AND CodAbonado=@CodAbonado AND NumFactura=@NumFactura"
            cmd = New SqlCommand(sql, db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@Año", SqlDbType.Int).Value = dtFact(0)("AñoLectura")
            cmd.Parameters.Add("@Mes", SqlDbType.Int).Value = dtFact(0)("BimLectura")
            cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = dtFact(0)("CodAbonado")
            cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = dtFact(0)("NumFactura")
            da = New SqlDataAdapter(cmd)
            da.Fill(dtPeaje)

            sql = "SELECT * FROM EmpresasDistribuidoras WHERE Empresa=@Empresa AND Codigo=@Codigo"
            cmd = New SqlCommand(sql, db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            ' With no FacturaPeaje row, dtPeaje(0) throws and the Catch sets errorGen.
            cmd.Parameters.Add("@Codigo", SqlDbType.Int).Value = dtPeaje(0)("EmpCualificadoPeaje")
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDist)

            ' The utilities namespace is declared again on this element, as well as on the root
            ' element.
            XMLW.WriteStartElement("utilities:UtilitiesExtension")
            XMLW.WriteAttributeString("xmlns:utilities", "http://www.facturae.es/Facturae/Extensions/Utilities")

            XMLW.WriteStartElement("Version")
            XMLW.WriteString("1.0")
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("DatosDelSuministro")
            XMLW.WriteStartElement("CUPS")
            XMLW.WriteString(dtFact(0)("CUPS"))
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("DireccionSuministro")
            XMLW.WriteStartElement("Direccion")
            ' Non-NULL street parts are joined with a trailing space each, giving, for example,
            ' "Mayor 5 B " with the space kept.
            Dim direccionTodo As String = ""
            If Not dtFact(0)("NombreCalle") Is DBNull.Value Then
                direccionTodo += dtFact(0)("NombreCalle").ToString + " "
            End If
            If Not dtFact(0)("NumDomicilio") Is DBNull.Value Then
                direccionTodo += dtFact(0)("NumDomicilio").ToString + " "
            End If
            If Not dtFact(0)("Extnumerodomici1") Is DBNull.Value Then
                direccionTodo += dtFact(0)("Extnumerodomici1").ToString + " "
            End If
            If Not dtFact(0)("AmpExtension1") Is DBNull.Value Then
                direccionTodo += dtFact(0)("AmpExtension1").ToString + " "
            End If
            XMLW.WriteString(direccionTodo)
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("CodigoPostal")
            ' A NULL supply postcode stops the extension with errorGen set, and the elements
            ' opened so far stay open.
            If Not dtFact(0)("CodPostal1") Is DBNull.Value Then
                XMLW.WriteString(dtFact(0)("CodPostal1"))
            Else
                errorGen = True
                Return
            End If

            ' The town query is prepared here but only executed once Poblacion has been opened.
            sql = "SELECT [texto-ciudad] FROM Ciudades WHERE Codigo=@Codigo"
            cmd = New SqlCommand(sql, db)
            cmd.Parameters.Add("@Codigo", SqlDbType.Int).Value = dtFact(0)("Ciudad")
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("Poblacion")
            ' A city code with no row returns Nothing and is handled like a NULL town.
            Dim poblacion As Object = cmd.ExecuteScalar
            If poblacion IsNot Nothing AndAlso Not poblacion Is DBNull.Value Then
                XMLW.WriteString(CStr(poblacion))
            ElseIf Not dtAbonados(0)("Ciudad") Is DBNull.Value Then
                XMLW.WriteString(CStr(dtAbonados(0)("Ciudad")))
            Else
                errorGen = True
                Return
            End If

            XMLW.WriteEndElement()

            XMLW.WriteStartElement("Provincia")
            sql = "SELECT TP.[prov-nom] FROM TablaProvincias TP inner join Ciudades C ON TP.[prov-cod]=C.Provincia WHERE C.Codigo=@Codigo"
            cmd = New SqlCommand(sql, db)
            cmd.Parameters.Add("@Codigo", SqlDbType.Int).Value = dtFact(0)("Ciudad")
            ' ExecuteScalar runs up to three times. A missing province writes "No determinado"
            ' after a warning, without setting errorGen.
            If cmd.ExecuteScalar IsNot Nothing AndAlso Not cmd.ExecuteScalar Is DBNull.Value Then
                XMLW.WriteString(cmd.ExecuteScalar)
            Else
                MessageBox.Show("La correlación entre la dirección de facturación y la provincia a la que pertenece es incorrecta. Revise los mantenimientos de las tablas ciudades y provincias.", "Welnerio")
                XMLW.WriteString("No determinado")
            End If
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("Pais")
            XMLW.WriteString("ESP")
            XMLW.WriteEndElement()

            XMLW.WriteEndElement()

            XMLW.WriteStartElement("Contrato")
            If Not dtAbonados(0)("Referenciaext1") Is DBNull.Value Then
                If dtAbonados(0)("Referenciaext1").ToString.Trim <> "" Then
                    XMLW.WriteStartElement("RefContratoEmpresa")
                    XMLW.WriteString(dtAbonados(0)("Referenciaext1"))
                    XMLW.WriteEndElement()
                End If
            End If
            XMLW.WriteStartElement("ReferenciaPropiaCliente")
            XMLW.WriteString(CStr(dtAbonados(0)("CodAbonado")))
            XMLW.WriteEndElement()

            XMLW.WriteEndElement()

            ' The distributor name is written only when a row was found, and it is cut to 30
            ' characters.
            If dtDist.Rows.Count <> 0 Then
                XMLW.WriteStartElement("Distribuidora")
                Dim nombreDistribuidora As String = dtDist(0)("Nombre").ToString
                If nombreDistribuidora.Length > 30 Then
                    nombreDistribuidora = nombreDistribuidora.Substring(0, 30)
                End If
                XMLW.WriteString(nombreDistribuidora)
                XMLW.WriteEndElement()
            End If

            XMLW.WriteStartElement("Tarifa")
            XMLW.WriteStartElement("CodigoTarifa")
            ' The tariff name is cut to 10 characters, so, for example, "TARIFA3.4BIS" becomes
            ' "TARIFA3.4B".
            Dim nombretarifa As String = dtFact(0)("NombreTarifa").ToString
            If nombretarifa.Length > 10 Then
                nombretarifa = nombretarifa.Substring(0, 10)
            End If
            XMLW.WriteString(nombretarifa)
            XMLW.WriteEndElement()
            XMLW.WriteEndElement()
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("UtilitiesDesgloseConsumos")
            XMLW.WriteStartElement("DesglosesConsumos")
            Dim consumoleido As Double = 0
            Dim consumocalculado As Double = 0

            ' ConsumoLeido is the current P1 meter reading and ConsumoCalculado is ConsumoM3. A
            ' non-numeric or NULL value stays 0.
            If IsNumeric(dtPeaje(0)("LecturaP1Act")) Then
                consumoleido = Double.Parse(dtPeaje(0)("LecturaP1Act"))
            End If
            If IsNumeric(dtFact(0)("ConsumoM3")) Then
                consumocalculado = Double.Parse(dtFact(0)("ConsumoM3"))
            End If

            XMLW.WriteStartElement("DesgloseConsumos")

            XMLW.WriteStartElement("Tipo")
            XMLW.WriteString("Consumo de gas")
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("ConsumoLeido")
            XMLW.WriteString(consumoleido.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("ConsumoCalculado")
            XMLW.WriteString(consumocalculado.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("UnidadMedida")
            XMLW.WriteString("m3")
            XMLW.WriteEndElement()

            XMLW.WriteEndElement()

            ' A second breakdown entry is written only when ConsumoP1 is numeric and positive, and
            ' consumocalculado is reused for it.
            If IsNumeric(dtPeaje(0)("ConsumoP1")) Then

                If Double.Parse(dtPeaje(0)("ConsumoP1")) > 0 Then

                    consumocalculado = Double.Parse(dtPeaje(0)("ConsumoP1"))

                    XMLW.WriteStartElement("DesgloseConsumos")
                    XMLW.WriteStartElement("Tipo")
                    XMLW.WriteString("Consumo en kW")
                    XMLW.WriteEndElement()
                    XMLW.WriteStartElement("ConsumoCalculado")
                    XMLW.WriteString(consumocalculado.ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement()
                    XMLW.WriteStartElement("UnidadMedida")
                    XMLW.WriteString("kW")
                    XMLW.WriteEndElement()

                    XMLW.WriteEndElement()

                End If

            End If

            XMLW.WriteEndElement()

            ' The comment is written only for a positive numeric factor. The factor is
            ' concatenated with &, so it takes the current culture's number format and has no
            ' fixed decimal count.
            If IsNumeric(dtFact(0)("FactorConversion")) Then
                If Double.Parse(dtFact(0)("FactorConversion")) > 0 Then
                    XMLW.WriteStartElement("ComentariosDesgloseConsumos")
                    XMLW.WriteStartElement("ComentarioDesgloseConsumos")
                    XMLW.WriteString("Conversión: 1m3 = " & Double.Parse(dtFact(0)("FactorConversion")) & " kWh")
                    XMLW.WriteEndElement()
                    XMLW.WriteEndElement()
                End If
            End If

            XMLW.WriteEndElement()

            Dim TotAFacturarP1 As Double = 0
            Dim PrcEnerP1 As Double = 0
            Dim TotalFact As Double = 0
            Dim totalfacttodos As Double = 0

            XMLW.WriteStartElement("UtilitiesDesglosePrecios")
            XMLW.WriteStartElement("DesglosesPrecios")
            XMLW.WriteStartElement("DesglosePrecios")

            XMLW.WriteStartElement("Tipo")
            XMLW.WriteString("Consumo de Gas")
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("Unidad")
            XMLW.WriteString("kWh")
            XMLW.WriteEndElement()

            ' Only period 1 exists. TotalAFacturar therefore equals TotConsumoP1, or 0.00 when it
            ' is NULL, and the AFacturar element is then omitted.
            If Not dtPeaje(0)("TotConsumoP1") Is DBNull.Value Then
                TotalFact += dtPeaje(0)("TotConsumoP1")
                XMLW.WriteStartElement("AFacturar")
                XMLW.WriteString(Double.Parse(dtPeaje(0)("TotConsumoP1")).ToString("F").Replace(",", "."))
                XMLW.WriteEndElement()
            End If

            If Not dtPeaje(0)("PrecioEnerP1") Is DBNull.Value Then
                XMLW.WriteStartElement("Precio")
                XMLW.WriteString(Double.Parse(dtPeaje(0)("PrecioEnerP1")).ToString("F").Replace(",", "."))
                XMLW.WriteEndElement()
            End If

            XMLW.WriteEndElement()
            XMLW.WriteEndElement()
            XMLW.WriteStartElement("TotalesTipo")
            XMLW.WriteStartElement("TotalTipo")
            XMLW.WriteStartElement("Tipo")
            XMLW.WriteString("Consumo de Gas")
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("TotalAFacturar")
            XMLW.WriteString(TotalFact.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()
            XMLW.WriteEndElement()

            XMLW.WriteEndElement()
            XMLW.WriteEndElement()


            XMLW.WriteStartElement("UtilitiesHistoricoConsumos")
            ' History runs from Con12 down to Con1. Each non-NULL value is written with its
            ' matching Mes label, and NULL months are skipped without leaving gaps.
            For X As Integer = 12 To 1 Step -1
                If Not dtFact(0)("Con" & CStr(X)) Is DBNull.Value Then

                    XMLW.WriteStartElement("HistoricoConsumo")
                    XMLW.WriteStartElement("Periodo")
                    XMLW.WriteString(dtFact(0)("Mes" & CStr(X)))
                    XMLW.WriteEndElement()

                    XMLW.WriteStartElement("Valor")
                    XMLW.WriteString(Double.Parse(dtFact(0)("Con" & CStr(X))).ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement()

                    XMLW.WriteStartElement("UnidadMedida")
                    XMLW.WriteString("kWh")
                    XMLW.WriteEndElement()

                    XMLW.WriteEndElement()

                End If

            Next

            XMLW.WriteEndElement()

            ' Closes utilities:UtilitiesExtension. The caller closes Extensions.
            XMLW.WriteEndElement()
        Catch ex As Exception
            errorGen = True
        End Try
    End Sub

    ''' <summary>
    ''' Writes the LegalEntity or Individual element for the party, then its address and contact
    ''' details, and then closes the party element opened by CrearPartes. juridica and spain come
    ''' from the tax-number classification. A seller classified as a natural person gets empty
    ''' names, because names are only loaded for the buyer.
    ''' </summary>
    Private Sub CrearPersona(ByVal seller As Boolean, ByVal juridica As Boolean, ByVal spain As Boolean, ByRef XMLW As XmlTextWriter)
        Try

            Dim nombre As String = ""
            Dim trademanes As String = ""
            Dim nombreAbonado As String = ""
            Dim name As String = ""
            Dim FSurname As String = ""
            Dim SSurname As String = ""

            If seller = True Then
                nombre = Emp.Nombre
            Else
                If juridica Then
                    'Crear para guardarse también el Nombre Jurídico
                    sql = "SELECT NombreAbonado FROM ReciboGrafico WHERE NumFactura = @Factura"
                    cmd = New SqlCommand(sql, db)
                    cmd.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = NumFactura
                    ' ExecuteScalar returns the subscriber name stored on the invoice row for a
                    ' legal-entity buyer.
                    nombre = cmd.ExecuteScalar
                Else
                    'Crear para guardarse también el Nombre y Apellidos
                    dtPersona = New DataTable()

                    sql = "SELECT A.NombreAbonado, A.Nombre, A.Apellido1, A.Apellido2 FROM Abonados A INNER JOIN ReciboGrafico R ON A.Empresa=R.Empresa AND A.CodAbonado=R.CodAbonado WHERE R.NumFactura = @Factura"
                    cmd = New SqlCommand(sql, db)
                    cmd.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = NumFactura
                    da = New SqlDataAdapter(cmd)
                    da.Fill(dtPersona)

                    ' The row is read by position in the SELECT order. With no row, or with a NULL
                    ' name column, the conversion throws and the Catch sets errorGen.
                    nombreAbonado = dtPersona(0)(0)
                    name = dtPersona(0)(1)
                    FSurname = dtPersona(0)(2)
                    SSurname = dtPersona(0)(3)
                End If
            End If

            If juridica Then
                'Persona Jurídica
                XMLW.WriteStartElement("LegalEntity")
                XMLW.WriteStartElement("CorporateName")
                XMLW.WriteString(nombre)
                XMLW.WriteEndElement()

                'Que tiene los nombres comerciales
                Dim se_emite As Boolean = False
                If se_emite = True Then
                    XMLW.WriteStartElement("TradeName")
                    XMLW.WriteString(trademanes)
                    XMLW.WriteEndElement()
                End If

                'Si se añade Registros a Nuevos Puestos.
                If seller = True Then
                    ' Only the seller calls DatosRegistro, and every block inside it is currently
                    ' disabled by its flags.
                    DatosRegistro(XMLW, seller)
                End If
                Dim se_datos_registro As Boolean = False
                If se_datos_registro = True Then
                    DatosRegistro(XMLW)
                End If
            Else
                'Persona Física.

                If name = "" Or FSurname = "" Then
                    ' Only warns. Generation continues and writes empty Name or FirstSurname
                    ' elements.
                    MessageBox.Show("El nombre y apellidos del cliente no están correctamente insertados en los campos correspondientes de la base de datos. La factura no se generará correctamente. Por favor revise los datos en la base de datos", "Welnerio - Error en la base de datos")
                End If

                XMLW.WriteStartElement("Individual")
                XMLW.WriteStartElement("Name")
                XMLW.WriteString(name)
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("FirstSurname")
                XMLW.WriteString(FSurname)
                XMLW.WriteEndElement()
                ' SecondSurname is optional and written only when non-empty.
                If SSurname <> "" Then
                    XMLW.WriteStartElement("SecondSurname")
                    XMLW.WriteString(SSurname)
                    XMLW.WriteEndElement()
                End If
            End If

            'Crear Dirección Administrativa.
            CrearDireccion(seller, spain, XMLW)
            ' Address and contact details follow the name inside the same party element, as the
            ' schema requires.
            CrearDetallesContacto(XMLW, seller)

            ' Closes SellerParty or BuyerParty, which CrearPartes opened. Removing this call would
            ' nest the next party inside this one.
            XMLW.WriteEndElement()
        Catch ex As Exception
            errorGen = True
        End Try
    End Sub

    ''' <summary>
    ''' Writes RegistrationData only when IsRegistrationdata is True, and it is False. Each child
    ''' element has its own flag as well.
    ''' </summary>
    Private Sub DatosRegistro(ByRef XMLW As XmlTextWriter, Optional seller As Boolean = False)
        Try
            Dim IsRegistrationdata As Boolean = False
            If IsRegistrationdata Then
                XMLW.WriteStartElement("RegistrationData")

                Dim IsRegistro As Boolean = False
                If IsRegistro = True Then
                    XMLW.WriteStartElement("Book")
                    XMLW.WriteString("Libro")
                    XMLW.WriteEndElement()
                End If

                Dim registromen As Boolean = False
                If registromen = True Then
                    XMLW.WriteStartElement("RegisterOfCompaniesLocation")
                    XMLW.WriteString("Registro Mercantil")
                    XMLW.WriteEndElement()
                End If

                Dim hoja As Boolean = False
                If hoja = True Then
                    XMLW.WriteStartElement("Sheet")
                    XMLW.WriteString("Hoja")
                    XMLW.WriteEndElement()
                End If

                Dim folio As Boolean = False
                If folio = True Then
                    XMLW.WriteStartElement("Folio")
                    XMLW.WriteString("Folio")
                    XMLW.WriteEndElement()
                End If

                Dim section As Boolean = False
                If section = True Then
                    XMLW.WriteStartElement("Section")
                    XMLW.WriteString("Sección")
                    XMLW.WriteEndElement()
                End If

                Dim volume As Boolean = False
                If volume = True Then
                    XMLW.WriteStartElement("Volume")
                    XMLW.WriteString("Tomo")
                    XMLW.WriteEndElement()
                End If

                Dim otrosdatosregistral As Boolean = False
                If otrosdatosregistral = True Then
                    XMLW.WriteStartElement("AdditionalRegistrationData")
                    XMLW.WriteString("Otros datos registrales")
                    XMLW.WriteEndElement()
                End If

                XMLW.WriteEndElement()

            End If
        Catch ex As Exception
            errorGen = True
        End Try

    End Sub

    ''' <summary>
    ''' Writes AddressInSpain or OverseasAddress. Seller data come from Empresa. Buyer data come
    ''' from ReciboGrafico: suministro True uses the supply fields (…1), False the billing fields
    ''' (…2). Errors are shown in a message box and set errorGen.
    ''' </summary>
    Private Sub CrearDireccion(ByVal seller As Boolean, ByVal spain As Boolean, ByRef XMLW As XmlTextWriter, Optional ByVal suministro As Boolean = False)
        Try

            Dim dtdirecciones As New DataTable

            Dim direc As String
            Dim CodPostal As String
            Dim Poblac As String
            Dim Provincia As String

            If seller = True Then
                direc = Emp.Domicilio
                CodPostal = Emp.CP
                Poblac = Emp.Ciudad
                Provincia = Emp.Provincia
            Else
                ' The supply branch uses the invoice's city code with inner joins. The billing
                ' branch matches the city by its text and uses left joins, so it can return a row
                ' with a NULL province.
                If suministro Then
                    sql = "select (RG.nombrecalle + ' ' + isnull(RG.numdomicilio, '') + ' ' + isnull(RG.extnumerodomici1, '') + isnull(RG.ampextension1, '')) as Direccion, C.[texto-ciudad]" & _
                        " as Ciudad, RG.CodPostal1 as CodPostal, TP.[prov-nom] as Provincia" & _
                        " from recibografico RG inner join ciudades C on RG.ciudad = C.Codigo" & _
                        " left join tablaprovincias TP on C.Provincia=TP.[prov-cod]" & _
                        " WHERE RG.NumFactura = @Factura"
                Else
                    sql = "select (RG.domicilio2 + ' ' + isnull(RG.num2domicilio, '') + ' ' +  isnull(RG.extnumerodomici2,'') + isnull(RG.ampextension2,''))" & _
                       " as direccion, RG.[Texto-Ciudad] as ciudad, RG.codpostal2 as CodPostal, TP.[prov-nom] as Provincia from recibografico RG" & _
                       " left join ciudades C on RG.[texto-ciudad] = C.[texto-ciudad]" & _
                       " left join tablaprovincias TP on C.Provincia=TP.[prov-cod] WHERE RG.NumFactura = @Factura"
                End If

                cmd = New SqlCommand(sql, db)
                cmd.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = NumFactura
                da = New SqlDataAdapter(cmd)

                da.Fill(dtdirecciones)
                ' An empty result sets errorGen, and the caller continues writing elements that
                ' the constructor later abandons.
                If dtdirecciones.Rows.Count = 0 Then
                    errorGen = True
                    MessageBox.Show("Revise la base de datos. Faltan campos necesarios para completar la factura. Código de provincia en la tabla ciudades o nombre de ciudad en la tabla ReciboGrafico. La factura no puede completarse.", "error de Base de datos")
                    Exit Sub
                End If

                ' In SQL, + with a NULL street yields NULL for the whole address, and ToString
                ' turns that into an empty string.
                direc = dtdirecciones(0)("Direccion").ToString
                CodPostal = dtdirecciones(0)("CodPostal").ToString
                Poblac = dtdirecciones(0)("Ciudad").ToString

                ' A NULL province and a blank province both become "No definido", each with its
                ' own warning, and neither sets errorGen.
                If dtdirecciones(0)("Provincia") Is DBNull.Value Then
                    Provincia = "No definido"
                    MessageBox.Show("La correlación entre " & IIf(suministro, "el punto de suministro", "la dirección de facturación").ToString & " y la provincia a la que pertenece es incorrecta. Revise los mantenimientos de las tablas ciudades y provincias.", "Welnerio")
                ElseIf dtdirecciones(0)("Provincia").ToString.Trim = "" Then
                    Provincia = "No definido"
                    MessageBox.Show("El campo provincia de " & IIf(suministro, "el punto de suministro", "la dirección de facturación").ToString & " no está definido en la base de datos")
                Else
                    Provincia = dtdirecciones(0)("Provincia").ToString
                End If
            End If

            ' spain selects AddressInSpain with a fixed "ESP" country, or OverseasAddress with
            ' postcode and town joined, for example "28001 - Madrid".
            If spain = True Then
                XMLW.WriteStartElement("AddressInSpain")
                XMLW.WriteStartElement("Address")
                XMLW.WriteString(direc)
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("PostCode")
                XMLW.WriteString(CodPostal)
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("Town")
                XMLW.WriteString(Poblac)
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("Province")
                XMLW.WriteString(Provincia)
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("CountryCode")
                XMLW.WriteString("ESP")
                XMLW.WriteEndElement()
                XMLW.WriteEndElement()
            Else
                XMLW.WriteStartElement("OverseasAddress")
                XMLW.WriteStartElement("Address")
                XMLW.WriteString(direc)
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("PostCodeAndTown")
                XMLW.WriteString(CodPostal + " - " + Poblac)
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("Province")
                XMLW.WriteString(Provincia)
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("CountryCode")
                XMLW.WriteString("Not Implemented yet")
                XMLW.WriteEndElement()
                XMLW.WriteEndElement()
            End If
        Catch ex As Exception
            errorGen = True
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' Writes ContactDetails, taking the seller's data from Empresa and the buyer's from Abonados.
    ''' Blank or NULL values are skipped, and the element is not written at all when the query
    ''' returns no row. The optional cnocnae flag adds CnoCnae from the invoice row.
    ''' </summary>
    Private Sub CrearDetallesContacto(ByRef XMLW As XmlTextWriter, ByVal Seller As Boolean, Optional cnocnae As Boolean = False)

        XMLW.Formatting = Formatting.Indented
        XMLW.Indentation = 4

        If Seller = True Then
            sql = "Select tel, fax, email, web from Empresa where CodigoEmpresa = @Empresa"
        Else
            ' The buyer query returns ' ' as web, and Trim empties it, so a buyer never gets a
            ' WebAddress.
            sql = "select tel1 as tel, fax, [E-mail] as email, ' ' as web from abonados WHERE empresa=@Empresa AND CodAbonado=@CodAbonado"
        End If

        cmd = New SqlCommand(sql, db)
        ' The seller query only uses @Empresa. @CodAbonado is added only for the buyer query,
        ' which needs it.
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        If Seller = False Then
            cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = dtAbonados(0)("CodAbonado")
        End If

        Dim dtcontacto As New DataTable

        da = New SqlDataAdapter(cmd)
        da.Fill(dtcontacto)

        If dtcontacto.Rows.Count = 0 Then
            Exit Sub
        End If

        XMLW.WriteStartElement("ContactDetails")

        ' Child order is Telephone, TeleFax, WebAddress, ElectronicMail. The ifs must stay in this
        ' order to match the schema.
        If Not dtcontacto(0)("tel") Is DBNull.Value Then
            If dtcontacto(0)("tel").ToString.Trim <> "" Then
                XMLW.WriteStartElement("Telephone")
                XMLW.WriteString(CStr(dtcontacto(0)("tel")))
                XMLW.WriteEndElement()
            End If
        End If

        If Not dtcontacto(0)("fax") Is DBNull.Value Then
            If dtcontacto(0)("Fax").ToString.Trim <> "" Then
                XMLW.WriteStartElement("TeleFax")
                XMLW.WriteString(CStr(dtcontacto(0)("fax")))
                XMLW.WriteEndElement()
            End If
        End If

        If Not dtcontacto(0)("web") Is DBNull.Value Then
            If dtcontacto(0)("web").ToString.Trim <> "" Then
                XMLW.WriteStartElement("WebAddress")
                XMLW.WriteString(CStr(dtcontacto(0)("web")))
                XMLW.WriteEndElement()
            End If
        End If

        If Not dtcontacto(0)("email") Is DBNull.Value Then
            If dtcontacto(0)("email").ToString.Trim <> "" Then
                XMLW.WriteStartElement("ElectronicMail")
                XMLW.WriteString(CStr(dtcontacto(0)("email")))
                XMLW.WriteEndElement()
            End If
        End If

        Dim ispersonadecontacto As Boolean = False
        If ispersonadecontacto Then
            XMLW.WriteStartElement("ContactPersons")
            XMLW.WriteString("Personas de contacto")
            XMLW.WriteEndElement()
        End If

        ' Only set True by the DireccionDetallada path in CrearPartes, which is switched off.
        If cnocnae Then
            XMLW.WriteStartElement("CnoCnae")
            XMLW.WriteString(dtFact(0)("CNAE"))
            XMLW.WriteEndElement()
        End If

        Dim isINETownCode As Boolean = False
        If isINETownCode Then
            XMLW.WriteStartElement("INETownCode")
            XMLW.WriteString("Codigo INE de la poblacion")
            XMLW.WriteEndElement()
        End If

        Dim isAdditionalContactDetails As Boolean = False
        If isAdditionalContactDetails Then
            XMLW.WriteStartElement("AdditionalContactDetails")
            XMLW.WriteString("Otros datos de contacto")
            XMLW.WriteEndElement()
        End If
        'El contacto se hace a partir de la lotsa de datos que solicita de la empresa, contacto con emisor, web y tal, en el recibo está

        XMLW.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Writes PaymentDetails with one Installment: due date, Importe and payment means, plus the
    ''' account to be credited when one is known. A blank FormaPagoFacturaE becomes means 0.
    ''' </summary>
    Private Sub DetallesDePago(ByRef XMLW As XmlTextWriter)
        Try
            Dim queentregoanyopago As Boolean = False 'En caso de que haya entregado obtención de pago con tarjeta. --> ANULADO
            Dim ispagoarecibir As Boolean = False 'Para saber si hay que sumarle el impuesto.
            Dim ispagoporentidad As Boolean = False

            Dim formapago As Integer
            If (dtAbonados(0)("FormaPagoFacturae").ToString) <> "" Then
                formapago = dtAbonados(0)("FormaPagoFacturaE") 'forma de pago variable existente
            Else
                formapago = 0
            End If

            Select Case formapago
                Case 2 ' Pago en efectivo
                    ispagoporentidad = True

                Case 4 'Domiciliaciones Bancarias
                    queentregoanyopago = True

                Case Else
                    ispagoporentidad = False
                    queentregoanyopago = False
            End Select

            ' No valid due date means no PaymentDetails at all. Means 2 or 4 with neither an IBAN
            ' nor an account number shows a warning and also writes nothing.
            If dtFact(0)("FechaVencimiento") Is DBNull.Value Or Not IsDate(dtFact(0)("FechaVencimiento")) Then
                'No esta el campo de vencimiento rellenado.
                'En el detalle de pagos si existe un campo fecha vencimiento o pago, que solo puede llegar a este punto si existe.
                Exit Sub
                'Si NO existe vencimiento no hay detalle de pagos.
                'Pero si que es obligatorio para algunos clientes (no los que tienen aplazamientos)
            ElseIf (formapago = 2 Or formapago = 4) AndAlso (dtAbonados(0)("IBAN") Is DBNull.Value) AndAlso (dtAbonados(0)("NumCuenta") Is DBNull.Value) Then
                'Si existe fecha de vencimiento pero no existe NumeroCuentaparaRecibir o Pagar, preguntar (?)
                MessageBox.Show("No se ha encontrado IBAN o número de cuenta para el cliente " + cliente + ". La factura " + NumFactura + " se va a emitir sin detalles de pago." + vbNewLine + "Revise el mantenimiento para el cliente " + cliente + " y genere la factura de nuevo.", "Welnerio")
                Return
            End If

            XMLW.WriteStartElement("PaymentDetails")
            XMLW.WriteStartElement("Installment")

            XMLW.WriteStartElement("InstallmentDueDate")
            Dim fechavenciento As DateTime
            ' The date was already checked with IsDate above, so fechavenciento always holds the
            ' parsed due date.
            If IsDate(dtFact(0)("FechaVencimiento")) Then
                fechavenciento = DateTime.Parse(dtFact(0)("FechaVencimiento"))
            End If
            XMLW.WriteString(fechavenciento.ToString("yyyy-MM-dd"))
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("InstallmentAmount")
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("PaymentMeans")
            ' The payment means is left-padded to two digits, so 4 becomes "04" and 13 stays "13".
            XMLW.WriteString(CStr(formapago).PadLeft(2, "0"c))
            XMLW.WriteEndElement()

            'Creacion de las diferentes formas de pago.
            If (Not dtAbonados(0)("IBAN") Is DBNull.Value AndAlso dtAbonados(0)("IBAN").ToString.Trim <> "") OrElse ((formapago = 2 Or formapago = 4) AndAlso Not dtAbonados(0)("NumCuenta") Is DBNull.Value AndAlso dtAbonados(0)("NumCuenta").ToString.Trim <> "") Then
                queentregoanyopago = True
            Else
                queentregoanyopago = False
            End If

            If queentregoanyopago = True Then
                XMLW.WriteStartElement("AccountToBeCredited")
                If Not dtAbonados(0)("IBAN") Is DBNull.Value AndAlso dtAbonados(0)("IBAN").ToString.Trim <> "" Then
                    XMLW.WriteStartElement("IBAN")
                    XMLW.WriteString(dtAbonados(0)("IBAN"))
                    XMLW.WriteEndElement()
                Else
                    XMLW.WriteStartElement("AccountNumber")
                    XMLW.WriteString(dtAbonados(0)("NumCuenta"))
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement()
            End If

            Dim PaymentReconciliationDetails As Boolean = False
            If PaymentReconciliationDetails Then
                XMLW.WriteStartElement("PaymentReconciliationReference")
                XMLW.WriteString(dtFact(0)("NumFactura"))
                XMLW.WriteEndElement()
            End If

            ispagoporentidad = False

            If ispagoporentidad = True Then
                XMLW.WriteStartElement("AccountToBeDebited")

                If Not dtAbonados(0)("IBAN") Is DBNull.Value Then
                    XMLW.WriteStartElement("IBAN")
                    XMLW.WriteString(CStr(dtAbonados(0)("IBAN")))
                    XMLW.WriteEndElement()
                Else
                    XMLW.WriteStartElement("AccountNumber")
                    XMLW.WriteString(CStr(dtAbonados(0)("NumCuenta")))
                    XMLW.WriteEndElement()
                End If

                Dim IsBankCode As Boolean = False
                If IsBankCode Then
                    XMLW.WriteStartElement("BankCode")
                    XMLW.WriteString("Código de la entidad financiera")
                    XMLW.WriteEndElement()
                End If

                Dim IsBranchCode As Boolean = False
                If IsBranchCode Then
                    XMLW.WriteStartElement("BranchCode")
                    XMLW.WriteString("Código de la oficina de la entidad financiera")
                    XMLW.WriteEndElement()
                End If

                Dim IsBranchInSpain As Boolean = False
                Dim EsEspanya As Boolean
                If IsBranchInSpain Then
                    If EsEspanya = True Then
                        XMLW.WriteStartElement("BranchInSpainAddress")
                        XMLW.WriteStartElement("Address")
                        XMLW.WriteString("Direccion")
                        XMLW.WriteEndElement()
                        XMLW.WriteStartElement("PostCode")
                        XMLW.WriteString("Código Postal asignado por Correos.")
                        XMLW.WriteEndElement()
                        XMLW.WriteStartElement("Town")
                        XMLW.WriteString("Población")
                        XMLW.WriteEndElement()
                        XMLW.WriteStartElement("Province")
                        XMLW.WriteString("Provincia")
                        XMLW.WriteEndElement()
                        XMLW.WriteStartElement("CountryCode")
                        XMLW.WriteString("Código Pais")
                        XMLW.WriteEndElement()
                        XMLW.WriteEndElement()
                    Else
                        XMLW.WriteStartElement("OverseasBranchAddress")
                        XMLW.WriteStartElement("Address")
                        XMLW.WriteString("Dirección")
                        XMLW.WriteEndElement()
                        XMLW.WriteStartElement("PostCodeAndTown")
                        XMLW.WriteString("Población y código postal")
                        XMLW.WriteEndElement()
                        XMLW.WriteStartElement("Province")
                        XMLW.WriteString("Provincia")
                        XMLW.WriteEndElement()
                        XMLW.WriteStartElement("CountryCode")
                        XMLW.WriteString("Código País")
                        XMLW.WriteEndElement()
                        XMLW.WriteEndElement()
                    End If
                End If

                If ispagoarecibir Then
                    XMLW.WriteStartElement("BIC")
                    XMLW.WriteString("Codigo SWIFT")
                    XMLW.WriteEndElement()
                End If
                ' el bic cliente y la entidad financiera se almacena a nivel de sepas en la aplicación de cobros/pagos.
                XMLW.WriteEndElement()
            End If

            'Optativo.
            Dim IntallmentPayment As Boolean = False
            If IntallmentPayment Then
                XMLW.WriteStartElement("CollectionAdditionalInformation")
                XMLW.WriteString("Observaciones de cobro")
                XMLW.WriteEndElement()
            End If

            Dim IsPaymentCode As Boolean = False
            If IsPaymentCode Then
                XMLW.WriteStartElement("RegulatoryReportingData")
                XMLW.WriteString("Código Estadístico")
                XMLW.WriteEndElement()
            End If

            Dim IsDebitReconsReferen As Boolean = False
            If IsDebitReconsReferen Then
                XMLW.WriteStartElement("DebitReconciliationReference")
                XMLW.WriteString("Referencia del pagador")
                XMLW.WriteEndElement()
            End If

            ' Closes Installment and then PaymentDetails.
            XMLW.WriteEndElement()

            XMLW.WriteEndElement()
        Catch ex As Exception
            errorGen = True
        End Try
    End Sub

    Dim totalimpuesto As Double = 0
    ''' <summary>
    ''' The gross total of all lines, set at the end of Llenalineas and read for TotalGrossAmount
    ''' and TotalGrossAmountBeforeTaxes.
    ''' </summary>
    Dim totalimporteBruto As Double = 0

    ''' <summary>
    ''' Builds dtLineas from the FacturaPeaje row joined to ReciboGrafico. It adds the consumption
    ''' and fixed-term lines, then toll, hydrocarbon tax, meter rental, canon and meter cession when
    ''' they apply and are non-zero, then any free lines from FacturaPeajeLineas. Each row's gross
    ''' is added to ImporteBruto. The columns are added on every call, so this must run only once
    ''' per instance.
    ''' </summary>
    Private Sub Llenalineas()
        Try

            ' The local dtPeaje hides the field of the same name. These rows are used only for
            ' building the lines.
            sql = "SELECT FacturaPeaje.*,ReciboGrafico.PrecioPeaje,ReciboGrafico.ImportePeaje,ReciboGrafico.ImporteImpuestoHidrocarburo,ReciboGrafico.ImporteCanon,ReciboGrafico.ImporteCesionContador FROM FacturaPeaje inner join ReciboGrafico on FacturaPeaje.empresa=ReciboGrafico.empresa and FacturaPeaje.Año=ReciboGrafico.AñoLectura and FacturaPeaje.Mes=ReciboGrafico.Bimlectura and FacturaPeaje.codabonado=ReciboGrafico.codabonado and FacturaPeaje.NumFactura=ReciboGrafico.NumFactura WHERE FacturaPeaje.NumFactura=@NumFactura"
            cmd = New SqlCommand(sql, db)
            cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = NumFactura

            Dim dtPeaje As New DataTable
            da = New SqlDataAdapter(cmd)
            da.Fill(dtPeaje)

            dtLineas.Columns.Add("Concepto", GetType(String))
            dtLineas.Columns.Add("Unidad", GetType(String))
            dtLineas.Columns.Add("Cantidad", GetType(Double))
            dtLineas.Columns.Add("Precio", GetType(Double))
            dtLineas.Columns.Add("Total", GetType(Double))
            dtLineas.Columns.Add("DtoText", GetType(String))
            dtLineas.Columns.Add("DtoImp", GetType(Double))
            dtLineas.Columns.Add("ImporteBruto", GetType(Double))

            ImporteBruto = 0

            Dim drL As DataRow

            drL = dtLineas.NewRow
            drL("Concepto") = "Consumo Gas"
            drL("Unidad") = "kWh"
            ' Reads row 0 without a check. An invoice with no FacturaPeaje row throws, and
            ' errorGen is set.
            drL("Cantidad") = dtPeaje(0)("TotConsumoP1")
            drL("Precio") = dtPeaje(0)("PrecioEnerP1")
            drL("Total") = dtPeaje(0)("ImporteEnerP1")
            ' With a discount text, the gross is the total minus the discount: 80.00 - 8.00 gives
            ' 72.00. Without one, both discount columns stay NULL and the gross equals the total.
            If Not IsDBNull(dtPeaje(0)("TextoDtoEnerP1")) AndAlso dtPeaje(0)("TextoDtoEnerP1") <> "" Then
                drL("DtoText") = dtPeaje(0)("textoDtoEnerP1")
                drL("DtoImp") = dtPeaje(0)("ImporteDtoEnerP1")
                Dim totaldto As Double = drL("Total") - drL("DtoImp")
                drL("ImporteBruto") = totaldto
            Else
                drL("DtoText") = System.DBNull.Value
                drL("DtoImp") = System.DBNull.Value
                drL("ImporteBruto") = drL("Total")
            End If

            ImporteBruto += drL("ImporteBruto")
            dtLineas.Rows.Add(drL)

            drL = dtLineas.NewRow
            drL("Concepto") = "Término Fijo"
            ' Aplicacion "M" gives the unit "Meses", and any other value gives "días". The
            ' quantity is DiasFacturar1.
            drL("Unidad") = IIf(dtFact(0)("Aplicacion") = "M", "Meses", "días")
            drL("Cantidad") = dtFact(0)("DiasFacturar1")
            drL("Precio") = dtPeaje(0)("PrecioPotP1")
            drL("Total") = dtPeaje(0)("ImportePotP1")
            drL("DtoText") = System.DBNull.Value
            drL("DtoImp") = System.DBNull.Value
            drL("ImporteBruto") = drL("Total")
            ImporteBruto += drL("ImporteBruto")
            dtLineas.Rows.Add(drL)

            ' Lines not given a discount keep DBNull in DtoText and DtoImp, which is how
            ' CrearCuerpoFacturas knows to skip the discount block.
            If Not IsDBNull(dtPeaje(0)("ImportePeaje")) AndAlso dtPeaje(0)("ImportePeaje") <> 0 Then
                drL = dtLineas.NewRow
                drL("Concepto") = "Importe Peaje"
                drL("Unidad") = "kWh"
                drL("Cantidad") = dtPeaje(0)("TotConsumoP1")
                drL("Precio") = dtPeaje(0)("PrecioPeaje")
                drL("Total") = dtPeaje(0)("ImportePeaje")
                drL("ImporteBruto") = drL("Total")
                ImporteBruto += drL("ImporteBruto")
                dtLineas.Rows.Add(drL)
            End If

            'CTC
            If IHIndependiente() = 1 Then
                'Si es independiente entonces.
                If Not IsDBNull(dtPeaje(0)("ImporteImpuestoHidrocarburo")) AndAlso dtPeaje(0)("ImporteImpuestoHidrocarburo") <> 0 Then
                    ' With IHIndependiente 1, the hydrocarbon tax and meter rental become ordinary
                    ' lines included in ImporteBruto. Otherwise the body reports them as a tax and
                    ' a general surcharge instead.
                    drL = dtLineas.NewRow
                    drL("Concepto") = "Importe Impuesto Hidrocarburo"
                    drL("Cantidad") = 1
                    drL("Precio") = dtPeaje(0)("ImporteImpuestoHidrocarburo")
                    drL("Total") = dtPeaje(0)("ImporteImpuestoHidrocarburo")
                    drL("ImporteBruto") = drL("Total")
                    ImporteBruto += drL("ImporteBruto")
                    dtLineas.Rows.Add(drL)
                End If

                If Not IsDBNull(dtFact(0)("talqreac")) AndAlso dtFact(0)("talqreac") <> 0 Then
                    drL = dtLineas.NewRow
                    drL("Concepto") = "Alquiler Equipo de Medida"
                    drL("Unidad") = "kWh"
                    ' The string "1" is converted to the column's Double type when it is assigned.
                    drL("Cantidad") = "1"
                    drL("Precio") = dtFact(0)("talqreac")
                    drL("Total") = dtFact(0)("talqreac")
                    drL("DtoText") = System.DBNull.Value
                    drL("DtoImp") = System.DBNull.Value
                    drL("ImporteBruto") = dtFact(0)("talqreac")
                    ImporteBruto += drL("ImporteBruto")
                    dtLineas.Rows.Add(drL)
                End If
            End If

            If Not IsDBNull(dtPeaje(0)("ImporteCanon")) AndAlso dtPeaje(0)("ImporteCanon") <> 0 Then
                drL = dtLineas.NewRow
                drL("Concepto") = "Importe Canon"
                drL("Cantidad") = 1
                drL("Precio") = dtPeaje(0)("ImporteCanon")
                drL("Total") = dtPeaje(0)("ImporteCanon")
                drL("ImporteBruto") = drL("Total")
                ImporteBruto += drL("ImporteBruto")
                dtLineas.Rows.Add(drL)
            End If

            If Not IsDBNull(dtPeaje(0)("ImporteCesionContador")) AndAlso dtPeaje(0)("ImporteCesionContador") <> 0 Then
                drL = dtLineas.NewRow
                drL("Concepto") = "Importe Cesión Contador"
                drL("Cantidad") = 1
                drL("Precio") = dtPeaje(0)("ImporteCesionContador")
                drL("Total") = dtPeaje(0)("ImporteCesionContador")
                drL("ImporteBruto") = drL("Total")
                ImporteBruto += drL("ImporteBruto")
                dtLineas.Rows.Add(drL)
            End If

            sql = "SELECT * FROM FacturaPeajeLineas WHERE NumFactura=@NumFactura"
            cmd = New SqlCommand(sql, db)
            cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = NumFactura

            Dim dtL As New DataTable
            da = New SqlDataAdapter(cmd)
            da.Fill(dtL)

            ' Each extra line copies its description, quantity, unit price and amount. It has no
            ' unit or discount, and its gross is its amount.
            For Each dr In dtL.Rows
                drL = dtLineas.NewRow
                drL("Concepto") = dr("Descripcion")
                drL("Cantidad") = dr("Cantidad")
                drL("Precio") = dr("PrecioUnitario")
                drL("Total") = dr("Importe")
                drL("ImporteBruto") = dr("Importe")
                ImporteBruto += drL("ImporteBruto")
                dtLineas.Rows.Add(drL)
            Next

            totalimporteBruto = ImporteBruto
        Catch
            errorGen = True
        End Try
    End Sub
    ''' <summary>
    ''' Returns the company's IHIndependiente setting: the stored value, or 0 when there is no row
    ''' or the column is NULL. Each call queries the database again. Errors show a message and
    ''' execution resumes with the next statement, so a failed query leaves dt empty and the result
    ''' is 0.
    ''' </summary>
    Public Function IHIndependiente() As Long
        On Error GoTo Handler
        Dim dt As New DataTable
        Dim cmd As New SqlClient.SqlCommand("Select IHIndependiente from empresa where codigoempresa=@Empresa", Datos.db)
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
        Dim da As New SqlClient.SqlDataAdapter(cmd)
        da.Fill(dt)
        ' A non-zero row count converts to True.
        If dt.Rows.Count() Then
            If Not dt.Rows(0)("IHIndependiente") Is DBNull.Value Then
                IHIndependiente = dt.Rows(0)("IHIndependiente")
            Else
                IHIndependiente = 0
            End If
        Else
            IHIndependiente = 0

        End If
        Exit Function
Handler:
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Builds the reading summary in Lecturas: the period in dd/MM/yyyy, then one line per tariff
    ''' period with the previous and current readings and their marks. For example, 1200 and 1350
    ''' give " Lect. anterior 1200.00 … Lect. actual 1350.00 …". The loop only covers period 1. A
    ''' NULL reading counts as 0.
    ''' </summary>
    Private Sub CrearLecturas()
        Try
            sql = "SELECT * FROM FacturaPeaje WHERE Empresa=@Empresa AND Año=@Año AND Mes=@Mes AND CodAbonado=@CodAbonado AND NumFactura=@NumFactura"
            cmd = New SqlCommand(sql, db)
            ' 0 removes the command timeout, so a slow query waits instead of failing.
            cmd.CommandTimeout = 0
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@Año", SqlDbType.Int).Value = dtFact(0)("AñoLectura")
            cmd.Parameters.Add("@Mes", SqlDbType.Int).Value = dtFact(0)("BimLectura")
            cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = dtFact(0)("CodAbonado")
            cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = dtFact(0)("NumFactura")
            da = New SqlDataAdapter(cmd)
            da.Fill(dtPeaje)

            Lecturas = "Fecha desde " & Format(dtFact(0)("FechaLecturaAnt"), "dd/MM/yyyy") & " hasta " & Format(dtFact(0)("FechaLectura"), "dd/MM/yyyy") & vbNewLine

            For x As Integer = 1 To 1
                Dim lecturaant As Double = If(dtPeaje(0)("LecturaP" & CStr(x) & "Ant") Is DBNull.Value, 0, Double.Parse(dtPeaje(0)("LecturaP" & CStr(x) & "Ant")))
                Dim lecturaact As Double = If(dtPeaje(0)("LecturaP" & CStr(x) & "Act") Is DBNull.Value, 0, Double.Parse(dtPeaje(0)("LecturaP" & CStr(x) & "Act")))
                Lecturas = Lecturas & " Lect. anterior " & lecturaant.ToString("F").Replace(",", ".") & " " & dtFact(0)("SeñalAnterior") & " Lect. actual " & lecturaact.ToString("F").Replace(",", ".") & " " & dtFact(0)("SeñalActual") & vbNewLine
            Next

        Catch ex As Exception
            errorGen = True
        End Try
    End Sub

    ''' <summary>
    ''' Text built by CrearDireccionSuminitro and placed after the CUPS line in
    ''' InvoiceAdditionalInformation.
    ''' </summary>
    Dim DireccionSuministro As String
    ''' <summary>
    ''' Builds the supply address text in DireccionSuministro from the invoice's street parts,
    ''' postcode, town and province, ending in " ESP". It also fills dtPeaje and dtDist as a side
    ''' effect.
    ''' </summary>
    Private Sub CrearDireccionSuminitro()
        Try
            sql = "SELECT * FROM FacturaPeaje WHERE Empresa=@Empresa AND Año=@Año AND Mes=@Mes AND CodAbonado=@CodAbonado AND NumFactura=@NumFactura"
            cmd = New SqlCommand(sql, db)
            cmd.CommandTimeout = 0
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@Año", SqlDbType.Int).Value = dtFact(0)("AñoLectura")
            cmd.Parameters.Add("@Mes", SqlDbType.Int).Value = dtFact(0)("BimLectura")
            cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = dtFact(0)("CodAbonado")
            cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = dtFact(0)("NumFactura")
            da = New SqlDataAdapter(cmd)
            da.Fill(dtPeaje)

            sql = "SELECT * FROM EmpresasDistribuidoras WHERE Empresa=@Empresa AND Codigo=@Codigo"
            cmd = New SqlCommand(sql, db)
            cmd.CommandTimeout = 0
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@Codigo", SqlDbType.Int).Value = dtPeaje(0)("EmpCualificadoPeaje")
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDist)

            DireccionSuministro = "Direccion Suministro: "
            If Not dtFact(0)("NombreCalle") Is DBNull.Value Then
                DireccionSuministro += dtFact(0)("NombreCalle").ToString + " "
            End If
            If Not dtFact(0)("NumDomicilio") Is DBNull.Value Then
                DireccionSuministro += dtFact(0)("NumDomicilio").ToString + " "
            End If
            If Not dtFact(0)("Extnumerodomici1") Is DBNull.Value Then
                DireccionSuministro += dtFact(0)("Extnumerodomici1").ToString + " "
            End If
            If Not dtFact(0)("AmpExtension1") Is DBNull.Value Then
                DireccionSuministro += dtFact(0)("AmpExtension1").ToString + " "
            End If
            ' The postcode is preceded by an extra space, so parts are separated by two spaces.
            If Not dtFact(0)("CodPostal1") Is DBNull.Value Then
                DireccionSuministro += " "
                DireccionSuministro += dtFact(0)("CodPostal1").ToString + " "
            End If

            sql = "SELECT [texto-ciudad] FROM Ciudades WHERE Codigo=@Codigo"
            cmd = New SqlCommand(sql, db)
            cmd.CommandTimeout = 0
            cmd.Parameters.Add("@Codigo", SqlDbType.Int).Value = dtFact(0)("Ciudad")
            ' ExecuteScalar runs twice. A city code with no row returns Nothing, which like NULL
            ' takes the subscriber's city.
            If cmd.ExecuteScalar IsNot Nothing AndAlso Not cmd.ExecuteScalar Is DBNull.Value Then
                DireccionSuministro += " "
                DireccionSuministro &= cmd.ExecuteScalar & " "
            ElseIf Not dtAbonados(0)("Ciudad") Is DBNull.Value Then
                DireccionSuministro += " "
                DireccionSuministro &= dtAbonados(0)("Ciudad") & " "
            End If


            sql = "SELECT TP.[prov-nom] FROM TablaProvincias TP inner join Ciudades C ON TP.[prov-cod]=C.Provincia WHERE C.Codigo=@Codigo"
            cmd = New SqlCommand(sql, db)
            cmd.CommandTimeout = 0
            cmd.Parameters.Add("@Codigo", SqlDbType.Int).Value = dtFact(0)("Ciudad")
            ' A missing province row returns Nothing, not DBNull. The branch is then taken, and
            ' only the surrounding spaces are appended.
            If Not cmd.ExecuteScalar Is DBNull.Value Then
                DireccionSuministro += " "
                DireccionSuministro &= cmd.ExecuteScalar & " "
            End If

            DireccionSuministro += " " + "ESP"

        Catch ex As Exception
            errorGen = True
        End Try
    End Sub

    ''' <summary>
    ''' Loads the issuing company's name, tax number, postcode, city and address, and then looks up
    ''' the province by city name. If any of the first five columns is NULL or blank, it shows a
    ''' message and returns with every field left Nothing. The property setters discard their
    ''' values, so only the public fields can change the data.
    ''' </summary>
    Public Class Empresa

        Public strNombre As String
        Public strNIF As String
        Public strCP As String
        Public strCiudad As String
        Public strDomicilio As String
        Public strProvincia As String

        Dim dtEmpresa As New DataTable

        Public Sub New()
            Dim sql As String = "select NombreEmpresa, NIF, CodPostal, ciudad, domicilio" & _
                                " from Empresa where CodigoEmpresa = @Empresa"
            Dim cmd As New SqlCommand(sql, db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim da As New SqlDataAdapter(cmd)
            da.Fill(dtEmpresa)

            ' Reads row 0 without a row check, so a missing Empresa row throws out of this
            ' constructor.
            For x As Integer = 0 To dtEmpresa.Columns.Count - 1
                If dtEmpresa(0)(x) Is DBNull.Value OrElse dtEmpresa(0)(x).ToString.Trim = "" Then
                    MessageBox.Show("En la tabla Empresa de su base de datos falta información para el campo " & dtEmpresa.Columns(x).ColumnName & ". No se puede crear factura electrónica sin él. Por favor, rellénelo antes de ningún otro proceso.", "Welnerio")
                    Exit Sub
                End If
            Next

            strNombre = dtEmpresa(0)(0)
            strNIF = dtEmpresa(0)(1)
            strCP = dtEmpresa(0)(2)
            strCiudad = dtEmpresa(0)(3)
            strDomicilio = dtEmpresa(0)(4)

            ' LIKE with the plain city name behaves as equality unless the name contains wildcard
            ' characters. Case sensitivity follows the database collation.
            sql = "select [prov-nom] from tablaprovincias t" & _
                " inner join ciudades c on t.[prov-emp] = c.empresa" & _
                " AND t.[prov-cod]= c.Provincia" & _
                " where t.[prov-emp] = @Empresa and c.[texto-ciudad] LIKE @Ciudad"

            cmd = New SqlCommand(sql, db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@Ciudad", SqlDbType.NVarChar).Value = strCiudad

            ' No match returns Nothing, which like DBNull gets the fallback text.
            If cmd.ExecuteScalar Is Nothing OrElse cmd.ExecuteScalar Is DBNull.Value Then
                strProvincia = "Pendiente determinar"
            Else
                strProvincia = cmd.ExecuteScalar
            End If
        End Sub

        Public Property Nombre As String
            Get
                Return strNombre
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property NIF As String
            Get
                Return strNIF
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property CP As String
            Get
                Return strCP
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property Ciudad As String
            Get
                Return strCiudad
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property Domicilio As String
            Get
                Return strDomicilio
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Property Provincia As String
            Get
                Return strProvincia
            End Get
            Set(ByVal value As String)
            End Set
        End Property

    End Class

    Dim strFecha As String
    Dim fecha As DateTime
    ''' <summary>
    ''' Reading text written by CrearLecturas and then prefixed with CUPS and the supply address in
    ''' CrearCuerpoFacturas.
    ''' </summary>
    Dim Lecturas As String
End Class
