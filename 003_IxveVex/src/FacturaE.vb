Imports System.Xml
Imports ClosedXML.Excel
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.IO
Imports System.Security
Imports System.Text.RegularExpressions

Partial Public Class FacturaE

    ''' <summary>
    ''' Modalidad is never changed in this class, so CrearCabecera always takes the single-invoice
    ''' branch: "I", a count of 1 and EUR.
    ''' </summary>
    Dim Modalidad As Boolean = False
    Dim extensiones As Boolean = False
    Dim iban As Boolean = True
    ''' <summary>
    ''' While False, no EquivalentInEuros element is written in any of the batch totals.
    ''' </summary>
    Dim eqInEur As Boolean = False

    Dim dtDatos As DataTable
    Dim sql As String
    Dim cmd As SqlCommand
    Dim da As SqlDataAdapter
    Dim dtPersona As DataTable
    Dim NumFactura As String
    Dim dtEmp As New DataTable
    Dim Emp As New Empresa
    Dim dtLineas As New DataTable
    Dim ImporteBruto As Double
    Dim dtAbonados As New DataTable
    Dim dtFact As New DataTable
    Dim dtPeaje As New DataTable
    Dim dtDist As New DataTable

    Dim Importe As Double

    ''' <summary>
    ''' The section builders set this instead of throwing. The constructor checks it after each
    ''' section and aborts generation.
    ''' </summary>
    Dim errorGen As Boolean = False

    Dim totalimpuesto As Double = 0
    Dim totalimporteBruto As Double = 0

    Dim strFecha As String
    Dim fecha As Date
    Dim Lecturas As String
    Dim DireccionSuministro As String
    Dim CodPostal5 As String

    ''' <summary>
    ''' Builds the Facturae XML for one invoice and saves it under AppPath. check is True only once
    ''' the local file has been written and closed. Any exception ends in the catch below with check
    ''' False. codificacion 1 selects UTF-8; 0 or any other value selects ASCII.
    ''' </summary>
    Public Sub New(Factura As String, ByRef check As Boolean, Optional codificacion As Integer = 0)
        '************************************************
        Dim XMLW As XmlTextWriter = Nothing
        Try
            '---------------------------------------------
            NumFactura = Factura

            ' The left join keeps the invoice row even when no Abonados row matches; IdContrato is
            ' then null.
            sql = "SELECT ReciboGrafico.*,Abonados.IdContrato from ReciboGrafico left join Abonados on ReciboGrafico.empresa=Abonados.empresa and ReciboGrafico.codabonado=Abonados.codabonado WHERE ReciboGrafico.NumFactura = @Factura"
            cmd = New SqlCommand(sql, db)
            cmd.CommandTimeout = 0
            cmd.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = NumFactura

            da = New SqlDataAdapter(cmd)
            da.Fill(dtFact)

            sql = "SELECT * FROM Empresa WHERE CodigoEmpresa = @CodigoEmpresa"
            cmd = New SqlCommand(sql, db)
            cmd.CommandTimeout = 0
            cmd.Parameters.Add("@CodigoEmpresa", SqlDbType.Int).Value = CodigoEmpresa

            da = New SqlDataAdapter(cmd)
            da.Fill(dtEmp)

            ' An unknown invoice number stops everything here, before any file is created.
            If dtFact.Rows.Count = 0 Then
                Throw New Exception("La factura " & NumFactura & " no se ha encontrado en la base de datos. Cancelando generación de factura-e.")
            End If

            ' Parsing the column's own ToString uses the same culture both ways. A null Importe
            ' gives "", which throws and is reported by the outer catch.
            Importe = Double.Parse(dtFact(0)("Importe").ToString)

            ' A null CodAbonado throws on conversion and is reported by the outer catch.
            Dim abonado As Integer = CInt(dtFact(0)("CodAbonado"))

            sql = "SELECT * FROM Abonados WHERE Empresa=@Empresa AND CodAbonado=@CodAbonado"
            cmd = New SqlCommand(sql, db)
            cmd.CommandTimeout = 0
            cmd.Parameters.AddWithValue("@Empresa", dtFact(0)("Empresa"))
            cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = abonado

            da = New SqlDataAdapter(cmd)
            da.Fill(dtAbonados)

            ' CrearPartes later reads dtAbonados(0) for the DIR3 lookup, so at least one row is
            ' required here.
            If dtAbonados.Rows.Count = 0 Then
                Throw New Exception("Cancelando la generación de factura-e " & NumFactura & " por faltar los datos del abonado.")
            End If

            Llenalineas()

            Dim StringXML As String
            Dim sw As New StringWriter
            Dim xw As New XmlTextWriter(sw)

            Dim RutaFacturaE As String = AppPath(False) & "\Factura Electronica"

            If Not IO.Directory.Exists(RutaFacturaE) Then
                MkDir(RutaFacturaE)
            End If
            'Preguntamos si hay configurada ruta para crear una copia de la factura-e.xml
            'creamos primero el Facturae.xml correspondiente a la factura de SOLMEVIK existente en nuestro sistema
            'y la otra copia en la ruta parametrizada

            '----IDENTIFICACIÓN DEL FICHERO XML A CREAR-------
            Dim auxNumFactura As String = abonado.ToString("D10")

            ' This is always exactly 10 characters. "1234" is left-padded to "0000001234" (the
            ' loop adds 10 - 4 = 6 zeros). "AB1234567890" keeps only its last ten characters,
            ' "1234567890".
            Dim auxNumFactura10 As String
            If NumFactura.Length < 10 Then

                auxNumFactura10 = NumFactura
                For i As Integer = 0 To 9 - NumFactura.Length
                    auxNumFactura10 = "0" + auxNumFactura10
                Next
            Else

                auxNumFactura10 = NumFactura.Substring(NumFactura.Length - 10)

            End If
            Dim Encode As System.Text.Encoding

            ' ASCII cannot represent accented characters such as those in "Órgano Gestor". Use 1
            ' (UTF-8) when that text must survive.
            Select Case codificacion
                Case 0
                    Encode = System.Text.Encoding.ASCII
                Case 1
                    Encode = System.Text.Encoding.UTF8
                Case Else
                    Encode = System.Text.Encoding.ASCII
            End Select

            ' This must stay equal to the path opened at the XmlTextWriter below, because the
            ' EVREVIA step and the copy read the file back from RutaName. Example: abonado 57 and
            ' invoice "1234" give "Facturae00000000570000001234.xml".
            Dim RutaName As String = RutaFacturaE & "\Facturae" & auxNumFactura & auxNumFactura10 & ".xml"
            Dim XmlRuta = ""
            ' The copy keeps the same file name; only the folder differs.
            If RutaAutoFacturaE.Length > 0 Then
                XmlRuta = RutaAutoFacturaE & "\Facturae" & auxNumFactura & auxNumFactura10 & ".xml"
            End If
            XMLW = New XmlTextWriter(RutaFacturaE & "\Facturae" & auxNumFactura & auxNumFactura10 & ".xml", Encode)
            XMLW.Formatting = Formatting.Indented
            XMLW.Indentation = 4
            XMLW.WriteStartDocument()
            ' Child elements are written without a prefix and no default namespace is declared, so
            ' they are in no namespace. Only the root carries the fe: prefix.
            XMLW.WriteStartElement("fe:Facturae")
            XMLW.WriteAttributeString("xmlns:ds", "http://www.w3.org/2000/09/xmldsig#")
            XMLW.WriteAttributeString("xmlns:fe", "http://www.facturae.es/Facturae/2009/v3.2/Facturae")
            XMLW.WriteAttributeString("xmlns:utilities", "http://www.facturae.es/Facturae/Extensions/Utilities")

            '<FileHeader>
            XMLW.WriteStartElement("FileHeader")
            ' Tipoemisor 1 writes "EM", so the ThirdParty block is never emitted from here.
            CrearCabecera(Modalidad, 1, XMLW)

            ' Closing releases the file handle. Whatever was written up to this point stays on
            ' disk at RutaName.
            If errorGen Then
                sw.Close()
                XMLW.Close()
                Throw New Exception("Cancelando la generación de factura-e " & NumFactura)
            End If

            XMLW.WriteEndElement() ' FileHeader

            '<Parties>
            XMLW.WriteStartElement("Parties")
            'Damos los datos del vendedor
            CrearPartes(True, XMLW)
            'Damos los datos del comprador
            CrearPartes(False, XMLW)
            If errorGen Then
                sw.Close()
                XMLW.Close()
                Throw New Exception("Cancelando la generación de factura-e " & NumFactura)
            End If
            XMLW.WriteEndElement() 'Parties
            '<Invoices>

            XMLW.WriteStartElement("Invoices")
            CrearCuerpoFacturas(XMLW)
            If errorGen Then
                sw.Close()
                XMLW.Close()
                Throw New Exception("Cancelando la generación de factura-e " & NumFactura)
            End If

            XMLW.WriteEndElement() 'Invoices

            XMLW.WriteEndElement() 'Facturae

            Debug.Write(XMLW)
            XMLW.Flush()

            StringXML = sw.ToString
            StringXML = System.Text.RegularExpressions.Regex.Replace(StringXML, "&lt;", "<")
            StringXML = System.Text.RegularExpressions.Regex.Replace(StringXML, "&gt;", ">")

            sw.Close()
            XMLW.Close()


            ' Set before the EVREVIA and copy steps. An exception in the EVREVIA step still reaches
            ' the outer catch and resets check to False.
            check = True

            'Si el abonado se llama EVREVIA-CALRITOR, creamos el XML de la factura de EVREVIA.
            If EVREVIA(abonado) Then
                ' This reads the saved file from disk, which is why the writer must already be
                ' closed above.
                Dim Deta As String
                Using lector As New XmlTextReader(RutaName)
                    Dim xmlData As New SqlXml(lector)
                    Deta = xmlData.Value
                End Using
                ContinuarEVREVIA(Deta)
            End If

            'Comprobamos si hay ruta configurada para copiar XML
            If XmlRuta.Length > 0 Then
                Try
                    ' File.Copy without overwrite throws if the target exists. The catch swallows
                    ' that and any other copy error, so an older copy stays in place and check
                    ' remains True.
                    File.Copy(RutaName, XmlRuta)
                Catch ex As Exception

                End Try
            End If


        Catch ex As Exception
            ' Every failure in the constructor, including the section aborts above, is reported
            ' only through this message box and check.
            MessageBox.Show(ex.Message, "Welnerio")
            check = False
            If XMLW IsNot Nothing AndAlso XMLW.WriteState <> WriteState.Closed Then XMLW.Close()
        End Try


    End Sub

    ''' <summary>
    ''' Writes the FileHeader content. Modalidad True writes the "L" batch with literal text in
    ''' place of the count and currency. Tipoemisor outside 1 to 3 writes an empty
    ''' InvoiceIssuerType.
    ''' </summary>
    Private Sub CrearCabecera(ByRef Modalidad As Boolean, Tipoemisor As Integer, ByRef XMLW As XmlTextWriter)
        '---------------------------------------------
        '3.- Tipo del emisor (1.1) ---OBLIGATORIO  
        '1.- Emisor obligado a expedir factura           - Operaciones realizadas por empresario o profesional, que está obligado a expedir factura con arreglo al artículo 3 del Reglamento por el que se regulan las obligaciones de facturación, aprobado por Real Decreto 1619/2012, de 30 de noviembre.
        '2.- Receptor autorizado por el emisor obligado - Operaciones realizadas según lo previsto en el artículo 4 del Reglamento por el que se regulan las obligaciones de facturación, aprobado por Real Decreto 1619/2012, de 30 de noviembre.
        '3.- Tercero autorizado por el emisor obligado  - Operaciones realizadas según lo previsto en el artículo 5 del Reglamento por el que se regulan las obligaciones de facturación, aprobado por Real Decreto 1619/2012, de 30 de noviembre.
        '-------------------------------------------
        Dim EsTercero As Boolean = False
        Dim personFilled As Boolean = False
        Dim residenceFilled As Boolean = True

        XMLW.Formatting = Formatting.Indented
        XMLW.Indentation = 4
        '<SchemaVersion>
        XMLW.WriteStartElement("SchemaVersion") '(1.1) ---OBLIGATORIO 
        XMLW.WriteString("3.2")
        XMLW.WriteEndElement()

        '<Modality>

        XMLW.WriteStartElement("Modality")    '(1.2) ---OBLIGATORIO 
        If Modalidad Then
            XMLW.WriteString("L")
        Else
            XMLW.WriteString("I")
        End If
        XMLW.WriteEndElement()

        '<InvoiceIssuerType>
        XMLW.WriteStartElement("InvoiceIssuerType")    '(1.3) ---OBLIGATORIO
        Select Case Tipoemisor
            Case 1
                XMLW.WriteString("EM") 'EM - Sólo se admite la opción 'EM'
                EsTercero = False
            Case 2
                XMLW.WriteString("RE") 'RE - Sólo se admite la opción 'EM'
                EsTercero = False
            Case 3
                XMLW.WriteString("TE")
                EsTercero = True
        End Select

        XMLW.WriteEndElement() 'InvoiceIssuerType

        '<ThirdParty>
        If EsTercero Then
            XMLW.WriteStartElement("ThirdParty") 'Datos del tercero. (1.4) --- OPCIONAL Obligatorio sólo cuando el Tipo de Emisor sea 'TE'.

            '<TaxIdentification>
            XMLW.WriteStartElement("TaxIdentification") 'Datos identificativos del tercero. (1.4.1) --- OBLIGATORIO
            '<PersonTypeCode>
            XMLW.WriteStartElement("PersonTypeCode") '(1.4.1.1) -- OBLIGATORIO
            XMLW.WriteString("Tipo de persona")
            XMLW.WriteEndElement() 'PersonTypeCode
            '<ResidenceTypeCode>
            XMLW.WriteStartElement("ResidenceTypeCode") '(1.4.1.2) --OBLIGATORIO
            XMLW.WriteString("Tipo de residencia")
            XMLW.WriteEndElement() 'ResidenceTypeCode
            '<TaxIdentificationNumber>
            XMLW.WriteStartElement("TaxIdentificationNumber") '(1.4.1.3) --OBLIGATORIO
            XMLW.WriteString("NIF/CIF")

            XMLW.WriteEndElement() 'TaxIdentificationNumber

            XMLW.WriteEndElement() 'TaxIdentification

            XMLW.WriteEndElement() 'ThirdParty

        End If

        If Modalidad Then

            XMLW.WriteStartElement("Batch") '(1.5) OBLIGATORIO

            '<BatchIdentifier>
            XMLW.WriteStartElement("BatchIdentifier") '(1.5.1) -- OBLIGATORIO
            ' BatchIdentifier is the seller NIF followed directly by the invoice number, with no
            ' separator.
            XMLW.WriteString(Emp.NIF & NumFactura)
            XMLW.WriteEndElement()

            '<InvoicesCount>
            XMLW.WriteStartElement("InvoicesCount") '(1.5.2) --OBLIGATORIO

            XMLW.WriteString("Número de facturas")

            XMLW.WriteEndElement() ' InvoicesCount


            '<TotalInvoicesAmount>
            XMLW.WriteStartElement("TotalInvoicesAmount") '(1.5.3) --OBLIGATORIO
            '<TotalAmount>
            XMLW.WriteStartElement("TotalAmount") '(1.5.3.1) --OBLIGATORIO
            ' "F" uses the current culture's decimal separator and its default of two decimals.
            ' Replacing a comma therefore turns a Spanish-culture 1234,5 into "1234.50". The three
            ' totals all use the single invoice amount.
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement() ' TotalAmount

            If eqInEur Then
                '<EquivalentInEuros>
                XMLW.WriteStartElement("EquivalentInEuros") ' (1.5.3.2) --OPCIONAL
                XMLW.WriteString("Cantidad")
                XMLW.WriteEndElement() ' EquivalentInEuros
            End If


            XMLW.WriteEndElement() 'TotalInvoicesAmount
            '<TotalOutstandingAmount>
            XMLW.WriteStartElement("TotalOutstandingAmount") '(1.5.4) --OBLIGATORIO
            '<TotalAmount>
            XMLW.WriteStartElement("TotalAmount") '(1.5.4.1) --OBLIGATORIO
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement() ' TotalAmount

            If eqInEur Then
                '<EquivalentInEuros>
                XMLW.WriteStartElement("EquivalentInEuros") ' (1.5.4.2) --OPCIONAL
                XMLW.WriteString("Cantidad")
                XMLW.WriteEndElement() ' EquivalentInEuros
            End If

            XMLW.WriteEndElement() ' TotalOutstandingAmount
            '<TotalExecutableAmount>
            XMLW.WriteStartElement("TotalExecutableAmount") '(1.5.5) --OBLIGATORIO
            '<TotalAmount>
            XMLW.WriteStartElement("TotalAmount") '(1.5.5.1) --OBLIGATORIO
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement() ' TotalAmount

            If eqInEur Then
                '<EquivalentInEuros>
                XMLW.WriteStartElement("EquivalentInEuros") ' (1.5.5.2) --OPCIONAL cuando la moneda no es EUR
                XMLW.WriteString("Cantidad")
                XMLW.WriteEndElement() ' EquivalentInEuros
            End If


            XMLW.WriteEndElement() ' TotalExecutableAmount
            '<InvoiceCurrencyCode>
            XMLW.WriteStartElement("InvoiceCurrencyCode") '(1.6) --OBLIGATORIO
            XMLW.WriteString("Codigo de la moneda")
            XMLW.WriteEndElement() 'InvoiceCurrencyCode



            XMLW.WriteEndElement() 'Batch
        Else
            XMLW.WriteStartElement("Batch") '(1.5) OBLIGATORIO

            '<BatchIdentifier>
            XMLW.WriteStartElement("BatchIdentifier") '(1.5.1) -- OBLIGATORIO
            ' Same identifier rule as the "L" branch: seller NIF followed by the invoice number.
            XMLW.WriteString(Emp.NIF & NumFactura)
            XMLW.WriteEndElement()

            '<InvoicesCount>
            XMLW.WriteStartElement("InvoicesCount") '(1.5.2) --OBLIGATORIO

            XMLW.WriteString("1")

            XMLW.WriteEndElement() ' InvoicesCount


            '<TotalInvoicesAmount>
            XMLW.WriteStartElement("TotalInvoicesAmount") '(1.5.3) --OBLIGATORIO
            '<TotalAmount>
            XMLW.WriteStartElement("TotalAmount") '(1.5.3.1) --OBLIGATORIO
            ' Same formatting as above: 1234,5 under a comma-decimal culture becomes "1234.50".
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement() ' TotalAmount

            If eqInEur Then
                '<EquivalentInEuros>
                XMLW.WriteStartElement("EquivalentInEuros") ' (1.5.3.2) --OPCIONAL
                XMLW.WriteString("Cantidad")
                XMLW.WriteEndElement() ' EquivalentInEuros
            End If


            XMLW.WriteEndElement() 'TotalInvoicesAmount
            '<TotalOutstandingAmount>
            XMLW.WriteStartElement("TotalOutstandingAmount") '(1.5.4) --OBLIGATORIO
            '<TotalAmount>
            XMLW.WriteStartElement("TotalAmount") '(1.5.4.1) --OBLIGATORIO
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement() ' TotalAmount

            If eqInEur Then
                '<EquivalentInEuros>
                XMLW.WriteStartElement("EquivalentInEuros") ' (1.5.4.2) --OPCIONAL
                XMLW.WriteString("Cantidad")
                XMLW.WriteEndElement() ' EquivalentInEuros
            End If

            XMLW.WriteEndElement() ' TotalOutstandingAmount
            '<TotalExecutableAmount>
            XMLW.WriteStartElement("TotalExecutableAmount") '(1.5.5) --OBLIGATORIO
            '<TotalAmount>
            XMLW.WriteStartElement("TotalAmount") '(1.5.5.1) --OBLIGATORIO
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement() ' TotalAmount

            If eqInEur Then
                '<EquivalentInEuros>
                XMLW.WriteStartElement("EquivalentInEuros") ' (1.5.5.2) --OPCIONAL cuando la moneda no es EUR
                XMLW.WriteString("Cantidad")
                XMLW.WriteEndElement() ' EquivalentInEuros
            End If


            XMLW.WriteEndElement() ' TotalExecutableAmount
            '<InvoiceCurrencyCode>
            XMLW.WriteStartElement("InvoiceCurrencyCode") '(1.6) --OBLIGATORIO
            XMLW.WriteString("EUR")
            XMLW.WriteEndElement() 'InvoiceCurrencyCode

            XMLW.WriteEndElement() 'Batch
        End If

    End Sub

    ''' <summary>
    ''' Writes SellerParty or BuyerParty. The seller NIF comes from Emp. The buyer NIF is read from
    ''' the invoice row.
    ''' </summary>
    Private Sub CrearPartes(seller As Boolean, ByRef XMLW As XmlTextWriter)
        Dim ResidenceTypeCode As Boolean = True
        Dim IdenType As String = ""
        Dim Fisica As Boolean = True

        Dim PartyIdentificationFilled As Boolean = False
        Dim AdministrativeCentresFilled As Boolean = False

        '.- Residente en España----------------
        '     J: No es persona física
        '     F: Es persona física
        '.- Residente en otro estado de la UE-
        '     J: No es persona física
        '     F: Es persona física
        '.- Residente fuera de la UE-----------
        '     U: No es persona física
        '     E: Es persona física
        '--------------------------------------
        Dim NIF As String = ""
        If seller Then
            NIF = Emp.NIF
        Else
            sql = "SELECT NIF FROM ReciboGrafico WHERE NumFactura = @Factura"
            cmd = New SqlCommand(sql, db)
            cmd.CommandTimeout = 0
            cmd.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = NumFactura
            ' ExecuteScalar returns Nothing only when no invoice row matches. A null NIF column
            ' throws on CStr instead and is reported by the constructor's catch.
            NIF = CStr(cmd.ExecuteScalar)

            If NIF Is Nothing Then
                errorGen = True
                MessageBox.Show("Falta el NIF del cliente en la factura " & NumFactura)
                ' Exiting before any element is opened is acceptable only because the constructor
                ' aborts as soon as it sees errorGen.
                Exit Sub
            End If

        End If



        '--- Identificación del 'SellerParty' -----
        'NIF que comienza con 0 a 9: Si es Persona física
        'NIF que comienzan con X ó Y: Si es Persona física
        'NIF comienza con N ó W: Si es Persona jurídica
        'CIF: Si es Persona jurídica
        '------------------------------------------

        Dim cifras As String
        ' The NIF must have at least one character. An empty string throws here and ends in the
        ' constructor's catch.
        cifras = NIF.Substring(0, 1).ToUpper

        If cifras >= "0" AndAlso cifras <= "9" Then
            Fisica = False
            ResidenceTypeCode = True
        ElseIf cifras = "X" OrElse cifras = "Y" Then
            Fisica = False
            ResidenceTypeCode = False
        ElseIf cifras = "N" OrElse cifras = "W" Then
            Fisica = True
            ResidenceTypeCode = False
        Else
            Fisica = True
            ResidenceTypeCode = True
        End If

        If ResidenceTypeCode Then
            IdenType = "R"
        Else
            IdenType = "U"
        End If

        If seller Then
            XMLW.WriteStartElement("SellerParty") '(2.1) --OBLIGATORIO

        Else

            XMLW.WriteStartElement("BuyerParty") '(2.2) --OBLIGATORIO
        End If

        XMLW.WriteStartElement("TaxIdentification") '(2.x.1) --OBLIGATORIO
        '<PersonTypeCode>
        XMLW.WriteStartElement("PersonTypeCode") '(2.x.1.1) -- OBLIGATORIO
        XMLW.WriteString(IIf(Fisica, "J", "F"))
        XMLW.WriteEndElement()

        '<ResidenceTypeCode>
        XMLW.WriteStartElement("ResidenceTypeCode") '(2.x.1.1) --OBLIGATORIO
        XMLW.WriteString(IdenType)
        XMLW.WriteEndElement() 'ResidenceTypeCode

        '<TaxIdentificationNumber>
        XMLW.WriteStartElement("TaxIdentificationNumber") '(2.x.2.1) --OBLIGATORIO
        ' "ES" is prepended to every NIF, whichever residence code was chosen above.
        XMLW.WriteString("ES" & NIF)
        XMLW.WriteEndElement() 'TaxIdentificationNumber

        XMLW.WriteEndElement() 'TaxIdentification

        If PartyIdentificationFilled Then
            XMLW.WriteStartElement("PartyIdentification") '(2.x.3) --OPCIONAL
            'No se añaden
            XMLW.WriteEndElement()
        End If


        If AdministrativeCentresFilled Then
            XMLW.WriteStartElement("AdministrativeCentres") '(2.x.4) --OPCIONAL
            'Esta condición se me ocurre que puede ser que
            'tenga alguna forma en la que se facture lo referente a este IF. De momento no es el caso e EVREVIA
            Dim NumCentros As Integer = 1
            For i As Integer = 0 To NumCentros
                XMLW.WriteStartElement("AdministrativeCentre") '(2.x.4.1) --OPCIONAL
                'Comprobamos si se ha formulado el Código del Centro Administrativo. En el caso de EVREVIA no va informado.
                Dim CodigoCentro As Boolean = False
                If CodigoCentro Then
                    XMLW.WriteStartElement("CentreCode") '(2.x.4.1.1) --OBLIGATORIO
                    'No Se añade
                    XMLW.WriteEndElement()
                End If

                'Comprobamos si se ha formulado el Código del Rol. En el caso de EVREVIA no va informado.
                Dim CodigoRol As Boolean = False
                If CodigoRol Then
                    XMLW.WriteStartElement("RoleTypeCode") '(2.x.4.1.2) --OBLIGATORIO
                    'No Se añade
                    XMLW.WriteEndElement()
                End If

                'Busca si hay código del nombre del centro para añadirlo
                '<Name (2.x.1.1.1)>
                Dim Nombre As Boolean = False
                If Nombre Then
                    XMLW.WriteStartElement("Name") '(2.x.1.1.1) --OBLIGATORIO
                    'No se añade
                    XMLW.WriteEndElement()
                End If
                Dim Apellido1 As Boolean = False
                If Apellido1 Then
                    XMLW.WriteStartElement("FirstSurname") '(2.x.1.1.2) --OBLIGATORIO
                    'No se añade
                    XMLW.WriteEndElement()
                End If
                Dim Apellido2 As Boolean = False
                If Apellido2 Then
                    XMLW.WriteStartElement("SecondSurname") '(2.x.1.1.3) --OPCIONAL
                    'No se añade
                    XMLW.WriteEndElement()
                End If

                CrearDireccion(seller, ResidenceTypeCode, XMLW, False)




                '<ContactDetails (2.x.1.1.6)>
                If seller Then
                    CrearDetallesContacto(XMLW, seller, False)
                End If

                If seller = False Then
                    CrearDetallesContacto(XMLW, seller, True)
                End If

                'Búsqueda del Código GLN asalgo así: domicilio social 200 para el emisor y para el receptor depende de lo que indique el CIF del dueño
                'líneas que empiezan por 40 ó 41 que aparecen en la factura que es el proceden las obligaciones receptor
                Dim codigoGLN As Boolean = False
                If codigoGLN Then
                    XMLW.WriteStartElement("PhysicalGLN") '(2.x.1.2) --OPCIONAL
                    'No se añade
                    XMLW.WriteEndElement()
                End If

                'Búsqueda del código ICOR en la factura. EVREVIA en ninguna va informado
                Dim codigoICOR As Boolean = False
                If codigoICOR Then
                    'Buscamos el Código que debería figurar el la factura: ICOR
                    XMLW.WriteStartElement("LogicalOperationalPoint") '(2.x.1.4) --OPCIONAL
                    'No se añade
                    XMLW.WriteEndElement()
                End If

                Dim descripcion As Boolean = False
                If descripcion Then
                    'Aquí debería aparecer la Descripción del Comercializador del punto de suministro
                    XMLW.WriteStartElement("CentreDescription") '(2.x.4.1.6) --OPCIONAL
                    'No se añade
                    XMLW.WriteEndElement()
                End If


                XMLW.WriteEndElement()
            Next

            XMLW.WriteEndElement() 'AdministrativeCentres

        End If

        'Pasamos a averiguar el DIR3 para rellenar este apartado asalgo así:
        'Si es un particular por mi calle, no lo tendrá, pero si la venta es a alguna institución que tenga desglosado en tres datos
        'Si existen los DIR3 en el BuyerParty en el maestro de clientes, se tomará de ahí en caso de no existir se tomará del SybeVio del SC correspondiente

        If seller = False Then
            ' The abonado's FacturaElectronicaManual value selects which row of DIR3 codes applies
            ' to this buyer.
            sql = "SELECT * FROM FacturaElectronicaTextos WHERE Empresa=@Empresa AND Codigo=@Codigo"
            cmd = New SqlCommand(sql, db)
            cmd.CommandTimeout = 0
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@Codigo", SqlDbType.Int).Value = dtAbonados(0)("FacturaElectronicaManual")
            da = New SqlDataAdapter(cmd)

            Dim dtCodigos As New DataTable

            da.Fill(dtCodigos)

            If dtCodigos.Rows.Count = 0 Then
                errorGen = True
                MessageBox.Show("El cliente de la factura " & NumFactura & " no tiene registrados sus códigos de DIR3 en la base de datos. La factura no es válida sin ellos.")
                ' BuyerParty and TaxIdentification are left open here. That only works because the
                ' constructor throws once errorGen is set.
                Exit Sub
            End If

            XMLW.WriteStartElement("AdministrativeCentres") '(2.2.4) --OPCIONAL

            'O busco el código que me informe de los tipos de códigos que debe haber y entonces los
            'recorro todos del 1 al que corresponda
            Dim Cuantos As Integer = 3 'Son tres obligatorios por narices
            ' codigos, clases and clasetext are parallel arrays. Index i pairs each code with role
            ' "01", "02" or "03" and its description. Cuantos must not exceed their length of 3.
            Dim codigos() As String = {dtCodigos(0)("OficinaContableAbreviado").ToString, dtCodigos(0)("OrganosGestorAbreviado").ToString, dtCodigos(0)("UnidadTramitadoraAbreviado").ToString}
            Dim clases() As String = {"01", "02", "03"}
            Dim clasetext() As String = {"Oficina Contable", "Órgano Gestor", "Unidad Tramitadora"}

            For i As Integer = 0 To Cuantos - 1
                XMLW.WriteStartElement("AdministrativeCentre") '(2.x.4.1) --OPCIONAL

                XMLW.WriteStartElement("CentreCode") '(2.x.4.1.1) --OBLIGATORIO
                XMLW.WriteString(codigos(i))
                XMLW.WriteEndElement()

                XMLW.WriteStartElement("RoleTypeCode") '(2.x.4.1.2) --OBLIGATORIO
                XMLW.WriteString(clases(i))
                XMLW.WriteEndElement()


                ' Every centre gets the same buyer address, because the arguments do not depend on
                ' i.
                CrearDireccion(seller, ResidenceTypeCode, XMLW, False)

                XMLW.WriteStartElement("CentreDescription") '(2.x.4.1.6) --OPCIONAL
                XMLW.WriteString(clasetext(i))
                XMLW.WriteEndElement()

                XMLW.WriteEndElement()
            Next

            XMLW.WriteEndElement() 'AdministrativeCentres

        End If


        ' XmlTextWriter emits elements in call order. Keep TaxIdentification, then
        ' AdministrativeCentres, then the person data in this order, or the element order in the
        ' file changes.
        CrearPersona(seller, Fisica, ResidenceTypeCode, XMLW)

        XMLW.WriteEndElement() 'SellerParty o BuyerParty

    End Sub

End Class
