''' <summary>
''' Builds one factura-e XML file for an invoice of the current company and reports success through
''' the constructor's ByRef check. The constructor reads the invoice header, lines and footer, plus
''' the company and customer rows, into DataTables and copies the lines into dtLineas. It then
''' writes FileHeader, Parties and Invoices through an XmlTextWriter on a file named from the
''' customer and invoice numbers. Private builders append elements to that shared writer in strict
''' start/end order and signal failure by setting errorGen, sometimes after a message box. The
''' constructor checks the flag after each section and throws; its handler closes the writer and
''' sets check to False. The nested Empresa class supplies the issuer's name, NIF and address.
''' </summary>
Public Class FacturaEVarios
    ''' <summary>
    ''' Nothing in this class sets this to True, so CrearCabecera takes its individual branch:
    ''' Modality "I", InvoicesCount "1" and InvoiceCurrencyCode "EUR".
    ''' </summary>
    Private Modalidad As Boolean = False
    Private extensiones As Boolean = False
    Private iban As Boolean = True
    ''' <summary>
    ''' Guards every EquivalentInEuros element in the header, tax and line blocks; no code in this
    ''' class sets it to True, so those elements are left out of the file.
    ''' </summary>
    Private eqInEur As Boolean = False
    Private dtDatos As DataTable
    ''' <summary>
    ''' sql, cmd and da are shared scratch fields: each query overwrites all three, so they carry no
    ''' state from one method to the next and must be set up again before each use.
    ''' </summary>
    Private sql As String
    Private cmd As SqlClient.SqlCommand
    Private da As SqlClient.SqlDataAdapter
    Private dtPersona As DataTable
    ''' <summary>
    ''' Invoice number exactly as passed to the constructor; it is used unpadded in the queries,
    ''' BatchIdentifier, InvoiceNumber and messages, and padded or cut to 10 characters only for the
    ''' file name.
    ''' </summary>
    Private NumFactura As String
    Private dtEmp As New DataTable
    ''' <summary>
    ''' Created by a field initializer, so the Empresa constructor and its queries run before the
    ''' Try in New; an exception there, such as an empty Empresa table, reaches the caller of
    ''' FacturaEVarios instead of the handler below.
    ''' </summary>
    Private Emp As New Empresa
    ''' <summary>
    ''' Filled by LlenalineasVarios with eight columns in a fixed order; CrearCuerpoFacturas reads
    ''' them by position (0 to 7), so reordering the Columns.Add calls changes which value lands in
    ''' each XML element.
    ''' </summary>
    Private dtLineas As New DataTable
    ''' <summary>
    ''' Sum of FAL_IMPORTE over all invoice lines, set by LlenalineasVarios and written as
    ''' TotalGrossAmount; the loop in CrearCuerpoFacturas declares a local of the same name that
    ''' does not touch this field.
    ''' </summary>
    Private ImporteBruto As Double
    ''' <summary>
    ''' Holds the single customer row for FAC_CLIENTE; every builder reads row 0 directly, which is
    ''' safe only because the constructor throws when the table is empty.
    ''' </summary>
    Private dtAbonados As New DataTable
    ''' <summary>
    ''' Invoice header rows for NumFactura and the current company; only row 0 is read, for the
    ''' total, customer, issue date and due date.
    ''' </summary>
    Private dtFAC As New DataTable
    ''' <summary>
    ''' Invoice line rows, copied into dtLineas by LlenalineasVarios before any XML is written.
    ''' </summary>
    Private dtFAL As New DataTable
    ''' <summary>
    ''' Invoice footer; row 0 supplies the tax bases, rates and amounts and the totals before and
    ''' after taxes. With no footer row, the first dtFAP(0) access in CrearCuerpoFacturas throws and
    ''' its Catch sets errorGen.
    ''' </summary>
    Private dtFAP As New DataTable
    Private dtPeaje As New DataTable
    Private dtDist As New DataTable
    ''' <summary>
    ''' Invoice total from FAC_IMVTO1; the same value is written as the batch totals, InvoiceTotal,
    ''' TotalOutstandingAmount, TotalExecutableAmount and the installment amount.
    ''' </summary>
    Dim Importe As Double
    ''' <summary>
    ''' Sticky failure flag: builders set it and return, often leaving elements open. Nothing resets
    ''' it, so once set, every later check in the constructor sees it.
    ''' </summary>
    Private errorGen As Boolean = False
    Private totalimpuesto As Double = 0
    Private totalimporteBruto As Double = 0
    Private strFecha As String
    Private fecha As DateTime

    ''' <summary>
    ''' The caller learns the outcome only through check: True once the writer has closed normally,
    ''' False after any exception reaches the handler. codificacion picks the file encoding, with 1
    ''' for UTF-8 and 0 or any other value for ASCII.
    ''' </summary>
    Public Sub New(Factura As String, ByRef check As Boolean, Optional codificacion As Integer = 0)

        ' Declared before the Try so the handler can close the file writer if it was already
        ' opened when the failure happened.
        Dim xw As System.Xml.XmlTextWriter = Nothing
        Try
            NumFactura = Factura
            ' All queries filter by NumFactura and the global CodigoEmpresa, so the same number
            ' under another company is never read.
            sql = "SELECT * FROM FACTURAS_CABECERA WHERE FAC_NUMERO=@Factura AND FAC_EMPRESA=@Empresa"
            cmd = New SqlClient.SqlCommand(sql, db)
            cmd.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = NumFactura
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            da = New SqlClient.SqlDataAdapter(cmd)
            ' The line, footer and company queries run before the header check below, so a missing
            ' invoice still costs these round trips before the exception.
            da.Fill(dtFAC)
            sql = "SELECT * FROM FACTURAS_LINEA WHERE FAL_NUMERO=@Factura AND FAL_EMPRESA=@Empresa"
            cmd = New SqlClient.SqlCommand(sql, db)
            cmd.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = NumFactura
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtFAL)
            sql = "SELECT * FROM FACTURAS_PIE WHERE FAP_NUMERO=@Factura AND FAP_EMPRESA=@Empresa"
            cmd = New SqlClient.SqlCommand(sql, db)
            cmd.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = NumFactura
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtFAP)
            sql = "SELECT * FROM Empresa WHERE CodigoEmpresa = @CodigoEmpresa"
            cmd = New SqlClient.SqlCommand(sql, db)
            cmd.Parameters.Add("@CodigoEmpresa", SqlDbType.Int).Value = CodigoEmpresa
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtEmp)
            ' A header row is the only precondition tested before the total is read; the line and
            ' footer tables may still be empty at this point.
            If dtFAC.Rows.Count = 0 Then
                Throw New Exception("La factura " & NumFactura & " no se ha encontrado en la base de datos. Cancelando generación de factura-e.")
            End If

            ' Double.Parse uses the current culture on the column's text. A null FAC_IMVTO1
            ' becomes an empty string, which throws a FormatException that the handler turns into
            ' check = False.
            Importe = Double.Parse(dtFAC(0)("FAC_IMVTO1").ToString)

            ' Implicit conversion of the column to Integer; a null FAC_CLIENTE throws here and
            ' ends in the handler.
            Dim cliente As Integer = dtFAC(0)("FAC_CLIENTE")
            sql = "SELECT * FROM Abonados WHERE Empresa=@Empresa AND CodAbonado=@CodAbonado"
            cmd = New SqlClient.SqlCommand(sql, db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = cliente
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtAbonados)
            ' Every builder reads dtAbonados(0) without checking it, so an empty customer result
            ' must stop generation here.
            If dtAbonados.Rows.Count = 0 Then
                Throw New Exception("Cancelando la generación de factura-e " & NumFactura & " por faltar los datos del abonado.")
            End If

            ' Must run before CrearCuerpoFacturas, which reads dtLineas and ImporteBruto; it also
            ' adds columns, so it can run only once per instance.
            LlenalineasVarios()

            Dim strXML As String

            Dim sw As System.IO.StringWriter = New System.IO.StringWriter
            Dim xwT As System.Xml.XmlTextWriter = New System.Xml.XmlTextWriter(sw)
            ' The output folder sits under the path returned by AppPath(False) and is created on
            ' first use; the file itself is created or overwritten when the writer opens below.
            Dim folder As String = AppPath(False) & "\Factura Electronica Varios"
            If Not System.IO.Directory.Exists(folder) Then
                MkDir(folder)
            End If
            ' Customer code left-padded to ten digits, e.g. customer 42 gives "0000000042".
            Dim strCodAbonado As String = cliente.ToString("D10")
            Dim strNumFactura As String

            ' Normalises the invoice number to exactly ten characters: "1234" is padded to
            ' "0000001234", while a longer value such as "AB123456789012" keeps its last ten,
            ' "3456789012".
            If NumFactura.Length() < 10 Then
                strNumFactura = NumFactura
                For i = 1 To 10 - NumFactura.Length Step 1
                    strNumFactura = "0" & strNumFactura
                Next
            Else
                strNumFactura = NumFactura.Substring(NumFactura.Length() - 10)
            End If

            Dim myEnc As System.Text.Encoding
            ' ASCII is the default for 0 and for any unrecognised code; only 1 selects UTF-8.
            Select Case codificacion
                Case 0
                    myEnc = System.Text.Encoding.ASCII
                Case 1
                    myEnc = System.Text.Encoding.UTF8
                Case Else
                    myEnc = System.Text.Encoding.ASCII
            End Select

            ' File name example: customer 42 and invoice "1234" give
            ' "Facturae00000000420000001234.xml" in the folder above, so regenerating the same
            ' invoice replaces the earlier file.
            xw = New System.Xml.XmlTextWriter(folder & "\Facturae" & strCodAbonado & strNumFactura & ".xml", myEnc)

            ' CrearCabecera and CrearDetallesContacto set the same formatting again on this
            ' writer, so the output layout is decided here.
            xw.Formatting = System.Xml.Formatting.Indented
            xw.Indentation = 4

            'OJO, ES MUY IMPORTANTE QUE SE COLOQUEN CORRECTAMENTE LOS ELEMENTOS DE INICIO Y FIN PORQUE SINO EL XML SALE MAL

            xw.WriteStartDocument()

            ' The root declares the ds, fe and utilities prefixes used by the root element and by
            ' the extension element that CrearExtensiones writes.
            xw.WriteStartElement("fe:Facturae")
            xw.WriteAttributeString("xmlns:ds", "http://www.w3.org/2000/09/xmldsig#")
            xw.WriteAttributeString("xmlns:fe", "http://www.facturae.es/Facturae/2009/v3.2/Facturae")
            xw.WriteAttributeString("xmlns:utilities", "http://www.facturae.es/Facturae/Extensions/Utilities")

            ' FileHeader is opened and closed here, and CrearCabecera only writes its children;
            ' Modalidad (False) and issuer type 1 pick the individual, issuer-made header.
            xw.WriteStartElement("FileHeader")
            'esta función creará la cabecera del archivo
            CrearCabecera(Modalidad, 1, xw)
            ' The builders stop at their first problem without closing what they opened, so the
            ' file is abandoned here rather than continuing with unbalanced elements; the Throw
            ' carries the section name to the handler's message box.
            If errorGen = True Then
                sw.Close()
                xw.Close()
                Throw New Exception("Error al crear la cabecera de factura-e " & NumFactura)
            End If
            'cerrar el bloque
            xw.WriteEndElement()

            ' SellerParty is written first, then BuyerParty. errorGen is not reset between the
            ' calls, so a failure in the seller still lets the buyer call run before the check.
            xw.WriteStartElement("Parties")
            CrearPartes(True, xw)
            CrearPartes(False, xw)
            If errorGen = True Then
                sw.Close()
                xw.Close()
                Throw New Exception("Error al crear emisor/receptor de factura-e " & NumFactura)
            End If
            xw.WriteEndElement()

            ' Invoices receives exactly one Invoice element, written by CrearCuerpoFacturas.
            xw.WriteStartElement("Invoices")
            CrearCuerpoFacturas(xw)
            If errorGen = True Then
                sw.Close()
                xw.Close()
                Throw New Exception("Error al generar el cuerpo de factura-e " & NumFactura)
            End If
            xw.WriteEndElement()


            ' Closes the root element; every element opened in this method is closed by now.
            xw.WriteEndElement()
            Debug.Write(xw)
            ' Flushes the pending output to the file before Close.
            xw.Flush()

            strXML = sw.ToString
            strXML = System.Text.RegularExpressions.Regex.Replace(strXML, "&lt;", "<")
            strXML = System.Text.RegularExpressions.Regex.Replace(strXML, "&gt;", ">")
            sw.Close()
            xw.Close()
            ' Reached only when all three sections passed their errorGen checks and no exception
            ' was thrown.
            check = True

        Catch ex As Exception
            ' Shows the exception text, whether from the Throw statements above or from a runtime
            ' error. Closing the writer releases the file, and whatever was written so far stays
            ' in the output folder.
            MessageBox.Show(ex.Message, "Welnerio")
            If xw IsNot Nothing Then xw.Close()
            check = False
        End Try

    End Sub

    ''' <summary>
    ''' Writes SchemaVersion, Modality, InvoiceIssuerType and Batch into the FileHeader that the
    ''' constructor has opened. The optional ThirdParty and factoring blocks depend on the local
    ''' flags set below.
    ''' </summary>
    Private Sub CrearCabecera(ByRef Modalidad As Boolean, Tipoemisor As Integer, ByRef XMLW As Xml.XmlTextWriter)
        Dim Thirdparty As Boolean = False
        Dim Assignee As Boolean = False
        Dim LangISOtag As Boolean = True


        XMLW.Formatting = System.Xml.Formatting.Indented
        XMLW.Indentation = 4

        XMLW.WriteStartElement("SchemaVersion")
        XMLW.WriteString("3.2")
        XMLW.WriteEndElement() 'End de schemaversion

        XMLW.WriteStartElement("Modality")
        ' Example: with Modalidad False, as the constructor passes it, the element reads
        ' <Modality>I</Modality>.
        If Modalidad Then 'Si en el try nos ha llegado modalidad verdadera está en lote y metemos L, si está en individual metemos I
            XMLW.WriteString("L")
        Else
            XMLW.WriteString("I")
        End If
        XMLW.WriteEndElement() 'End de modalidad

        XMLW.WriteStartElement("InvoiceIssuerType")
        ' 1 writes "EM", 2 "RE" and 3 "TE" and also turns on ThirdParty; any other value leaves
        ' InvoiceIssuerType empty. The constructor passes 1.
        Select Case Tipoemisor
            Case 1
                XMLW.WriteString("EM")
                Thirdparty = False
            Case 2
                XMLW.WriteString("RE")
                Thirdparty = False
            Case 3
                XMLW.WriteString("TE")
                Thirdparty = True
        End Select
        XMLW.WriteEndElement() 'fin issuertype

        ' Written only for issuer type 3, so with the constructor's value of 1 it is skipped.
        If Thirdparty Then
            XMLW.WriteStartElement("ThirdParty")
            XMLW.WriteStartElement("TaxIdentification")
            XMLW.WriteStartElement("PersonTypeCode")
            XMLW.WriteString("Tipo de persona")
            XMLW.WriteEndElement() 'fin de personTypeCode
            XMLW.WriteStartElement("ResidenceTypeCode")
            XMLW.WriteString("Tipo de residencia")
            XMLW.WriteEndElement()
            XMLW.WriteStartElement("TaxIdentificationNumber")
            XMLW.WriteString("NIF/CIF")
            XMLW.WriteEndElement()
            XMLW.WriteEndElement() 'fin taxidentification
            XMLW.WriteEndElement() 'End de third party
        End If

        ' Both branches write a Batch element; the individual branch (False) is the one the
        ' constructor reaches, with a count of "1" and currency "EUR".
        If Modalidad = True Then
            'Si estamos en modalidad lote, crearemos el bloque batch que no tendremos si es individual
            XMLW.WriteStartElement("Batch")
            XMLW.WriteStartElement("BatchIdentifier")
            ' Batch identifier is the issuer NIF followed by the raw invoice number, e.g. NIF
            ' "B12345678" and invoice "1234" give "B123456781234".
            XMLW.WriteString(Emp.NIF & NumFactura) 'NIF Emisor + numerofactura
            XMLW.WriteEndElement()
            XMLW.WriteStartElement("InvoicesCount")
            XMLW.WriteString("Número de facturas")
            XMLW.WriteEndElement()
            XMLW.WriteStartElement("TotalInvoicesAmount")
            XMLW.WriteStartElement("TotalAmount")
            ' "F" formats with the culture's default decimals and no thousands separator, so
            ' replacing "," only changes the decimal mark: 1234.5 under a comma-decimal culture
            ' becomes "1234,50" and then "1234.50".
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement() 'fin Total amount
            If eqInEur Then
                XMLW.WriteStartElement("EquivalentInEuros")
                XMLW.WriteString("Cantidad") 'Si la moneda no es EUROS, indicar el importe convertido
                XMLW.WriteEndElement() 'ends equivalentineuros
            End If
            XMLW.WriteEndElement() ' ends totalamount
            XMLW.WriteStartElement("TotalOutstandingAmount") ' Remanente pendiente de cobro hacia el importe
            XMLW.WriteStartElement("TotalAmount")
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()
            If eqInEur Then
                XMLW.WriteStartElement("EquivalentInEuros")
                XMLW.WriteString("Cantidad") 'Si la moneda no es EUROS, indicar el importe convertido
                XMLW.WriteEndElement()
            End If
            XMLW.WriteEndElement()
            XMLW.WriteStartElement("TotalExecutableAmount") 'Importe que se puede demandar
            XMLW.WriteStartElement("TotalAmount")
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()
            If eqInEur Then
                XMLW.WriteStartElement("EquivalentInEuros")
                XMLW.WriteString("Cantidad") 'Si la moneda no es EUROS, indicar el importe convertido
                XMLW.WriteEndElement()
            End If
            XMLW.WriteEndElement()
            XMLW.WriteStartElement("InvoiceCurrencyCode")
            XMLW.WriteString("Codigo de la moneda") 'Recomendado: Factura obligatoriamente en EUROS
            XMLW.WriteEndElement()
            XMLW.WriteEndElement() 'Fin de Batch
        Else
            XMLW.WriteStartElement("Batch")
            XMLW.WriteStartElement("BatchIdentifier")
            ' Same identifier rule as the batch branch: issuer NIF plus the unpadded invoice
            ' number.
            XMLW.WriteString(Emp.NIF & NumFactura) 'NIF Emisor + numerofactura
            XMLW.WriteEndElement()
            XMLW.WriteStartElement("InvoicesCount")
            XMLW.WriteString("1") 'Tal y como está concebido el programa, en Factura E no se va a contemplar otras facturas rectificativas u otro tipo, por tanto se manda una unidad.
            XMLW.WriteEndElement() 'end invoicecounter
            XMLW.WriteStartElement("TotalInvoicesAmount")
            XMLW.WriteStartElement("TotalAmount")
            ' Total, outstanding and executable amounts all equal Importe, since no payments on
            ' account or withholdings are deducted anywhere in this class.
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement() 'cierro total amount
            If eqInEur Then
                XMLW.WriteStartElement("EquivalentInEuros")
                XMLW.WriteString("Cantidad") 'Si la moneda no es EUROS, indicar el importe convertido
                XMLW.WriteEndElement() 'end equivalent
            End If
            XMLW.WriteEndElement() 'cierro total invoice amount
            XMLW.WriteStartElement("TotalOutstandingAmount") 'Remanente pendiente de cobro
            XMLW.WriteStartElement("TotalAmount")
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()
            If eqInEur Then
                XMLW.WriteStartElement("EquivalentInEuros")
                XMLW.WriteString("Cantidad") 'Si la moneda no es EUROS, indicar el importe convertido
                XMLW.WriteEndElement()
            End If
            XMLW.WriteEndElement() 'end totaloutstandinamount
            XMLW.WriteStartElement("TotalExecutableAmount")
            XMLW.WriteStartElement("TotalAmount")
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()
            If eqInEur Then
                XMLW.WriteStartElement("EquivalentInEuros")
                XMLW.WriteString("Cantidad") 'Si la moneda no es EUROS, indicar el importe convertido
                XMLW.WriteEndElement()
            End If
            XMLW.WriteEndElement()
            XMLW.WriteStartElement("InvoiceCurrencyCode")
            XMLW.WriteString("EUR") 'Recomendado: Factura obligatoriamente en EUROS
            XMLW.WriteEndElement() 'end currencycode
            XMLW.WriteEndElement() 'end nobatchblock
        End If

        ' Assignee is False above, so no factoring block is written; when enabled, DetallesDePago
        ' would nest a PaymentDetails element inside FactoringAssignmentData.
        If Assignee Then
            XMLW.WriteStartElement("FactoringAssignmentData")
            XMLW.WriteStartElement("Assignee") 'Cesionario                   1
            XMLW.WriteStartElement("TaxIdentification") 'Información fiscal cesionario (NIF)
            XMLW.WriteStartElement("PersonTypeCode")
            XMLW.WriteString("Tipo de persona")
            XMLW.WriteEndElement() 'end Persontypecode
            XMLW.WriteStartElement("ResidenceTypeCode")
            XMLW.WriteString("Tipo de residencia")
            XMLW.WriteEndElement() 'end Residencetypecode
            XMLW.WriteStartElement("TaxIdentificationNumber")
            XMLW.WriteString("NIF/CIF")
            XMLW.WriteEndElement() 'end Fiscal number
            XMLW.WriteEndElement() 'end taxidentification
            XMLW.WriteEndElement() 'end asignee
            DetallesDePago(XMLW)
            XMLW.WriteStartElement("FactoringAssignmentClauses")
            XMLW.WriteString("Texto de la clausula de cesión")
            XMLW.WriteEndElement() 'end Factoring
            XMLW.WriteEndElement() 'end factoring assignment
        End If
    End Sub

    ''' <summary>
    ''' Writes one SellerParty or BuyerParty. For the buyer it also writes three DIR3 administrative
    ''' centres; for both it writes the person block through CrearPersona, then closes the party.
    ''' The NIF's first character decides both the person type and the residence code used by the
    ''' rest of the party.
    ''' </summary>
    Private Sub CrearPartes(ByVal seller As Boolean, ByRef XMLW As Xml.XmlTextWriter)
        Dim Spain As Boolean = True
        Dim ResidenceTypeCode As String = ""
        Dim LegalPerson As Boolean = True 'En los siguientes campos va intrinsecamente comprendido si es una persona jurídica o física
        Dim PartyId As Boolean = False
        Dim AdmCenter As Boolean = False
        Dim strNIF As String = ""

        ' An empty buyer NIF is detected before any element is opened, so the early return leaves
        ' the writer balanced; the constructor then aborts on errorGen.
        If seller = True Then
            strNIF = Emp.NIF
        Else
            strNIF = dtAbonados(0)("NIF").ToString
            If strNIF = "" Then
                errorGen = True
                MessageBox.Show("Falta el NIF del cliente en la factura " & NumFactura)
                Exit Sub
            End If
        End If
        ' Takes the first character of the NIF; an empty or missing issuer NIF throws here, and
        ' since this method has no Try, the exception reaches the constructor's handler.
        Dim pertip = strNIF.Substring(0, 1).ToUpper
        ' Examples: "12345678Z" (digit) and "X1234567L" are individuals resident in Spain;
        ' "N1234567A" is a legal person not resident; "B12345678" falls to the default, a resident
        ' legal person.
        Select Case pertip
            Case "0" To "9"
                LegalPerson = False
                Spain = True
            Case "X", "Y"
                LegalPerson = False
                Spain = True
            Case "N", "W"
                LegalPerson = True
                Spain = False
            Case Else
                'persona jurídica española
                LegalPerson = True
                Spain = True
        End Select
        ' R for resident, U otherwise; Spain also selects AddressInSpain or OverseasAddress in
        ' CrearDireccion.
        If Spain Then
            ResidenceTypeCode = "R"
        Else
            ResidenceTypeCode = "U"
        End If

        'Continuamos con la apertura del bloque
        If seller Then
            XMLW.WriteStartElement("SellerParty")
        Else
            XMLW.WriteStartElement("BuyerParty")
        End If

        XMLW.WriteStartElement("TaxIdentification") ' InFormacion Fiscal                         1 
        XMLW.WriteStartElement("PersonTypeCode") 'Tipo de persona                                                         1            
        ' IIf returns an Object, and the chosen "J" or "F" is converted to String for WriteString.
        XMLW.WriteString(IIf(LegalPerson, "J", "F")) '                               'J Juridica, F Fisica, S Entidad sin personalidad jurídica
        XMLW.WriteEndElement() 'Cierro PersonTypeCode                                                            1
        XMLW.WriteStartElement("ResidenceTypeCode") 'Tipo de residencia                                                 1                  
        XMLW.WriteString(ResidenceTypeCode)
        XMLW.WriteEndElement()  'Cierro residencetypecode                                                1
        XMLW.WriteStartElement("TaxIdentificationNumber") 'NIF / CIF                                         1
        ' "ES" is prefixed whatever the residence result, e.g. "B12345678" is written as
        ' "ESB12345678".
        XMLW.WriteString("ES" & strNIF)
        XMLW.WriteEndElement() 'Cierro taxidentificationnumber                      1
        XMLW.WriteEndElement() 'Cierro TaxIdentification    1

        If PartyId Then
            XMLW.WriteStartElement("PartyIdentification") '
            XMLW.WriteEndElement()
        End If

        ' AdmCenter is False, so this generic block is skipped; when enabled, the loop from 0 to i
        ' runs twice and writes two centres, passing True to CrearDetallesContacto for the buyer
        ' so CNAE is included.
        If AdmCenter Then
            XMLW.WriteStartElement("AdministrativeCentres")
            Dim i As Integer = 1
            For j = 0 To i
                XMLW.WriteStartElement("AdministrativeCentre")
                Dim CentreCode As Boolean = False
                If CentreCode Then
                    XMLW.WriteStartElement("CentreCode")
                    XMLW.WriteEndElement() 'CentreCode
                End If
                Dim RoleTypeCode As Boolean = False
                If RoleTypeCode Then
                    XMLW.WriteStartElement("RoleTypeCode")
                    XMLW.WriteEndElement() 'RoleTypeCode
                End If
                Dim Name As Boolean = False
                If Name Then 'En caso de que el Adm sea una persona, se podría informar el nombre y apellidos    1
                    XMLW.WriteStartElement("Name")
                    XMLW.WriteEndElement() 'Name
                End If
                Dim Firstsurname As Boolean = False
                If Firstsurname Then
                    XMLW.WriteStartElement("FirstSurname")
                    XMLW.WriteEndElement() 'firstsurname
                End If
                Dim SecSurname As Boolean = False
                If SecSurname Then
                    XMLW.WriteStartElement("SecondSurname")
                    XMLW.WriteEndElement() 'secondsurname
                End If
                CrearDireccion(seller, Spain, XMLW, False)
                If seller = True Then
                    CrearDetallesContacto(XMLW, seller, False) 'Llamamos al módulo para elaborar los datos de contacto.
                End If
                If seller = False Then
                    CrearDetallesContacto(XMLW, seller, True) 'Llamamos al módulo para elaborar los datos de contacto.
                End If
                Dim physicalgln As Boolean = False
                If physicalgln Then
                    XMLW.WriteStartElement("PhysicalGLN")
                    XMLW.WriteEndElement()
                End If
                Dim operationalpoint As Boolean = False
                If operationalpoint Then
                    XMLW.WriteStartElement("LogicalOperationalPoint")
                    XMLW.WriteEndElement()
                End If
                Dim descripcion As Boolean = False
                If descripcion Then
                    XMLW.WriteStartElement("CentreDescription")
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement() 'Cierro el bloque del Administrative Center
            Next
            XMLW.WriteEndElement() 'Cierre del bloque Administrative Centres
        End If

        ' The DIR3 codes come from FacturaElectronicaTextos, keyed by the customer's
        ' FacturaElectronicaManual value rather than by the customer code.
        If seller = False Then
            sql = "SELECT * FROM FacturaElectronicaTextos WHERE Empresa=@Empresa AND Codigo=@Codigo"
            cmd = New SqlClient.SqlCommand(sql, db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@Codigo", SqlDbType.Int).Value = dtAbonados(0)("FacturaElectronicaManual")
            da = New SqlClient.SqlDataAdapter(cmd)
            Dim dtDir3 As New DataTable
            da.Fill(dtDir3)
            ' BuyerParty and its TaxIdentification are already written at this point, so the early
            ' return leaves BuyerParty open; errorGen makes the constructor discard the file.
            If dtDir3.Rows.Count = 0 Then
                errorGen = True
                MessageBox.Show("El cliente de la factura " & NumFactura & " no tiene registrados sus códigos de DIR3 en la base de datos. La factura no es válida sin ellos.")
                Exit Sub
            End If

            XMLW.WriteStartElement("AdministrativeCentres")
            Dim i As Integer = 3
            ' The three arrays are aligned by index: entry 0 pairs the accounting office code with
            ' role "01", entry 1 the managing body with "02", and entry 2 the processing unit with
            ' "03".
            Dim OtipoCentre() As String = {dtDir3(0)("OficinaContableAbreviado").ToString, dtDir3(0)("OrganosGestorAbreviado").ToString, dtDir3(0)("UnidadTramitadoraAbreviado").ToString}
            Dim OCodClase() As String = {"01", "02", "03"}
            Dim OtextoClase() As String = {"Oficina Contable", "Órgano Gestor", "Unidad Tramitadora"}
            ' Runs j = 0, 1, 2; for example j = 1 writes the OrganosGestorAbreviado code with
            ' RoleTypeCode "02" and description "Órgano Gestor".
            For j = 0 To i - 1
                XMLW.WriteStartElement("AdministrativeCentre")
                XMLW.WriteStartElement("CentreCode")
                XMLW.WriteString(OtipoCentre(j))
                XMLW.WriteEndElement() 'CentreCode
                XMLW.WriteStartElement("RoleTypeCode")
                XMLW.WriteString(OCodClase(j))
                XMLW.WriteEndElement()
                ' Each centre repeats the buyer's billing address, so CrearDireccion runs its
                ' three lookups per centre, and again later in CrearPersona.
                CrearDireccion(seller, Spain, XMLW, False)
                XMLW.WriteStartElement("CentreDescription")
                XMLW.WriteString(OtextoClase(j))
                XMLW.WriteEndElement()
                XMLW.WriteEndElement() 'Cierro el bloque del Administrative Center
            Next
            XMLW.WriteEndElement() 'Cierre del bloque Administrative Centres
        End If

        'Creamos la persona
        CrearPersona(seller, LegalPerson, Spain, XMLW)

        'cerramos el bloque
        XMLW.WriteEndElement() 'cierra SellerParty

    End Sub

    ''' <summary>
    ''' Writes the single Invoice: header, issue data, tax outputs from the footer row, totals, one
    ''' InvoiceLine per dtLineas row, payment details when a payment method is set, and
    ''' AdditionalData with the supply extension. Any exception ends in the final Catch, which only
    ''' sets errorGen, so the user sees the constructor's generic body message and not the cause.
    ''' </summary>
    Private Sub CrearCuerpoFacturas(ByRef XMLW As Xml.XmlTextWriter)
        Try
            Dim ContributingTax As Boolean = False ' mostrar impuesto repercutido   
            Dim LegalLiterals As Boolean = False ' incluir literales legales en la factura
            Dim ThirdPartyDiscounts As Boolean = False ' Detallar gastos reembolsables
            Dim FinancialExpenses As Boolean = False 'Detallar gastos financieros
            Dim InvoiceSeriesCode As Boolean = False 'Usar serie además del numero de factura

            XMLW.WriteStartElement("Invoice")

            'Aquí empieza la cabecera de la factura
            XMLW.WriteStartElement("InvoiceHeader")
            ' The invoice number is written unpadded, unlike in the file name.
            XMLW.WriteStartElement("InvoiceNumber")
            XMLW.WriteString(NumFactura)
            XMLW.WriteEndElement()
            If InvoiceSeriesCode Then
                XMLW.WriteStartElement("InvoiceSeriesCode")
                XMLW.WriteString("Numero de serie de factura")
                XMLW.WriteEndElement()
            End If
            ' Fixed values: every invoice is written as document type "FC" with class "OO",
            ' whatever the footer or lines contain.
            XMLW.WriteStartElement("InvoiceDocumentType")
            XMLW.WriteString("FC")
            XMLW.WriteEndElement()
            XMLW.WriteStartElement("InvoiceClass")
            XMLW.WriteString("OO") ' Original
            XMLW.WriteEndElement()
            XMLW.WriteEndElement() 'end invoiceheader

            'Datos de emisión
            XMLW.WriteStartElement("InvoiceIssueData")

            ' Returns with Invoice and InvoiceIssueData still open; errorGen makes the constructor
            ' throw before anything else is written.
            If dtFAC(0)("FAC_FECHAMA") Is DBNull.Value Then
                errorGen = True
                MessageBox.Show("Falla la fecha de la factura " & NumFactura)
                Exit Sub
            End If

            XMLW.WriteStartElement("IssueDate")
            ' The column value is converted to text and parsed back with the current culture, then
            ' written in ISO form, e.g. 5 March gives "…-03-05".
            XMLW.WriteString(DateTime.Parse(dtFAC(0)("FAC_FECHAMA")).ToString("yyyy-MM-dd"))
            XMLW.WriteEndElement() 'End issuedate

            Dim InvoiceMoneda As Boolean = False
            XMLW.WriteStartElement("InvoiceCurrencyCode")
            XMLW.WriteString("EUR") ' Hay que poner ISO ALPHA-3 Por defecto el único valido EUR
            XMLW.WriteEndElement()
            Dim ExchangeRateDetails As Boolean = False
            If ExchangeRateDetails Then
                XMLW.WriteStartElement("ExchangeRateDetails") 'Datos del tipo de cambio Solo si la moneda es distinta de Euros
                XMLW.WriteStartElement("ExchangeRate")
                XMLW.WriteEndElement() 'end de exchangerate
                XMLW.WriteStartElement("ExchangeRateDate")
                XMLW.WriteEndElement() 'end de ExchangeRateDate
                XMLW.WriteEndElement() 'end de exchangerate details
            End If
            XMLW.WriteStartElement("TaxCurrencyCode") 'Moneda en la que se efectuan los importes Especificar formato ISO
            XMLW.WriteString("EUR")
            XMLW.WriteEndElement() 'end taxcurrencycode
            XMLW.WriteStartElement("LanguageName")
            Dim idioma As String
            ' The customer's Corte field picks the language: "E" gives "es", "C" gives "ca"; any
            ' other value, including null, leaves LanguageName empty.
            idioma = dtAbonados(0)("Corte").ToString.ToUpper
            Select Case idioma
                Case "E"
                    XMLW.WriteString("es")
                Case "C"
                    XMLW.WriteString("ca")
            End Select
            XMLW.WriteEndElement() 'Cierre de languagename
            XMLW.WriteEndElement() ' cierre invoiceissuedata
            'Datos Impositivos de salida
            XMLW.WriteStartElement("TaxesOutputs")
            'Bloque individual para cada uno de los impuestos

            Dim ZeroIvaIteration As Boolean = True

            ' Each of the first three footer bases gets its own Tax element only when it is
            ' present and non-zero; ZeroIvaIteration records whether any of them was written.
            If Not IsDBNull(dtFAP(0)("FAP_BASE1")) Then ' si existe base y es distinto de cero
                ' Late-bound comparison of the column value with 0; for example FAP_BASE1 = 100
                ' writes a Tax with code "01", while 0 skips the whole block.
                If dtFAP(0)("FAP_BASE1") <> 0 Then
                    ZeroIvaIteration = False

                    XMLW.WriteStartElement("Tax")
                    XMLW.WriteStartElement("TaxTypeCode")
                    XMLW.WriteString("01") '                          'Código de impuesto según la tabla 12.1 del apt 12.4.1 de la Guia
                    XMLW.WriteEndElement() 'cerramos el taxtypecode
                    XMLW.WriteStartElement("TaxRate")
                    ' Rate, base and tax amount come from the columns with the same suffix (IVA1,
                    ' BASE1, IVAIMPORTE1) and use the same "F" plus dot formatting as the header
                    ' totals.
                    XMLW.WriteString(Double.Parse(dtFAP(0)("FAP_IVA1")).ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement() 'Cierro el taxrate
                    XMLW.WriteStartElement("TaxableBase")
                    XMLW.WriteStartElement("TotalAmount")
                    XMLW.WriteString(Double.Parse(dtFAP(0)("FAP_BASE1")).ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement() 'cierro total amount
                    If eqInEur Then
                        XMLW.WriteStartElement("EquivalentInEuros")
                        XMLW.WriteEndElement()
                    End If
                    XMLW.WriteEndElement() 'Cierro el taxable base
                    XMLW.WriteStartElement("TaxAmount")
                    XMLW.WriteStartElement("TotalAmount")
                    XMLW.WriteString(Double.Parse(dtFAP(0)("FAP_IVAIMPORTE1")).ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement() 'cerramos el total  amount del taxamount
                    If eqInEur Then
                        XMLW.WriteStartElement("EquivalentInEuros")
                        XMLW.WriteEndElement()
                    End If
                    XMLW.WriteEndElement() ' cerramos el taxamouint
                    Dim SpecialtaxableBase As Boolean = False
                    If SpecialtaxableBase Then 'para bebidas alcóholicas 
                        XMLW.WriteStartElement("SpecialTaxableBase")
                        XMLW.WriteStartElement("TotalAmount")
                        XMLW.WriteEndElement() 'Cierro totalamount
                        If eqInEur Then
                            XMLW.WriteStartElement("EquivalentInEuros")
                            XMLW.WriteEndElement()
                        End If
                        XMLW.WriteEndElement() 'cerramos special taxable base
                    End If
                    Dim SpecialTaxAmount As Boolean = False
                    If SpecialTaxAmount Then
                        XMLW.WriteStartElement("SpecialTaxAmount")
                        XMLW.WriteStartElement("TotalAmount")
                        XMLW.WriteEndElement() 'cierro totalamount
                        If eqInEur Then
                            XMLW.WriteStartElement("EquivalentInEuros")
                            XMLW.WriteEndElement()
                        End If
                        XMLW.WriteEndElement() 'cerramos special tax amount
                    End If
                    Dim EquivalenceSurcharge As Boolean = False
                    If EquivalenceSurcharge Then
                        XMLW.WriteStartElement("EquivalenceSurcharge") 'solo se utiliza en el régimen especial del comerciante minorista
                        XMLW.WriteEndElement()
                    End If
                    Dim EquivalenceSurchargeAmount As Boolean = False
                    If EquivalenceSurchargeAmount Then
                        XMLW.WriteStartElement("EquivalenceSurchargeAmount")
                        XMLW.WriteStartElement("TotalAmount")
                        XMLW.WriteEndElement()
                        If eqInEur Then
                            XMLW.WriteStartElement("EquivalentInEuros")
                            XMLW.WriteEndElement()
                        End If
                        XMLW.WriteEndElement() 'Cierro equivalence surchargeamount
                    End If
                    XMLW.WriteEndElement() ' cierro Tax
                End If
            End If


            ' Same rule as base 1, with tax code "02" and the columns ending in 2.
            If Not IsDBNull(dtFAP(0)("FAP_BASE2")) Then ' si existe base y es distinto de cero
                If dtFAP(0)("FAP_BASE2") <> 0 Then
                    ZeroIvaIteration = False

                    XMLW.WriteStartElement("Tax")
                    XMLW.WriteStartElement("TaxTypeCode")
                    XMLW.WriteString("02") '                          'Código de impuesto según la tabla 12.1 del apt 12.4.1 de la Guia
                    XMLW.WriteEndElement()
                    XMLW.WriteStartElement("TaxRate")
                    XMLW.WriteString(Double.Parse(dtFAP(0)("FAP_IVA2")).ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement()
                    XMLW.WriteStartElement("TaxableBase")
                    XMLW.WriteStartElement("TotalAmount")
                    XMLW.WriteString(Double.Parse(dtFAP(0)("FAP_BASE2")).ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement() 'cierro total amount
                    If eqInEur Then
                        XMLW.WriteStartElement("EquivalentInEuros")
                        XMLW.WriteEndElement()
                    End If
                    XMLW.WriteEndElement() 'Cierro el taxable base
                    XMLW.WriteStartElement("TaxAmount")
                    XMLW.WriteStartElement("TotalAmount")
                    XMLW.WriteString(Double.Parse(dtFAP(0)("FAP_IVAIMPORTE2")).ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement() 'cerramos el total  amount del taxamount
                    If eqInEur Then
                        XMLW.WriteStartElement("EquivalentInEuros")
                        XMLW.WriteEndElement()
                    End If
                    XMLW.WriteEndElement() ' cerramos el taxamouint
                    Dim SpecialtaxableBase As Boolean = False
                    If SpecialtaxableBase Then 'para bebidas alcóholicas 
                        XMLW.WriteStartElement("SpecialTaxableBase")
                        XMLW.WriteStartElement("TotalAmount")
                        XMLW.WriteEndElement() 'Cierro totalamount
                        If eqInEur Then
                            XMLW.WriteStartElement("EquivalentInEuros")
                            XMLW.WriteEndElement()
                        End If
                        XMLW.WriteEndElement() 'cerramos special taxable base
                    End If
                    Dim SpecialTaxAmount As Boolean = False
                    If SpecialTaxAmount Then
                        XMLW.WriteStartElement("SpecialTaxAmount")
                        XMLW.WriteStartElement("TotalAmount")
                        XMLW.WriteEndElement() 'cierro totalamount
                        If eqInEur Then
                            XMLW.WriteStartElement("EquivalentInEuros")
                            XMLW.WriteEndElement()
                        End If
                        XMLW.WriteEndElement() 'cerramos special tax amount
                    End If
                    Dim EquivalenceSurcharge As Boolean = False
                    If EquivalenceSurcharge Then
                        XMLW.WriteStartElement("EquivalenceSurcharge") 'solo se utiliza en el régimen especial del comerciante minorista
                        XMLW.WriteEndElement()
                    End If
                    Dim EquivalenceSurchargeAmount As Boolean = False
                    If EquivalenceSurchargeAmount Then
                        XMLW.WriteStartElement("EquivalenceSurchargeAmount")
                        XMLW.WriteStartElement("TotalAmount")
                        XMLW.WriteEndElement()
                        If eqInEur Then
                            XMLW.WriteStartElement("EquivalentInEuros")
                            XMLW.WriteEndElement()
                        End If
                        XMLW.WriteEndElement() 'Cierro equivalence surchargeamount
                    End If
                    XMLW.WriteEndElement() ' cierro Tax
                End If
            End If

            ' Same rule again, with tax code "03" and the columns ending in 3.
            If Not IsDBNull(dtFAP(0)("FAP_BASE3")) Then 'Si existe base y es distinto de cero
                If dtFAP(0)("FAP_BASE3") <> 0 Then
                    ZeroIvaIteration = False

                    XMLW.WriteStartElement("Tax")
                    XMLW.WriteStartElement("TaxTypeCode")
                    XMLW.WriteString("03") '                          'Código de impuesto según la tabla 12.1 del apt 12.4.1 de la Guia
                    XMLW.WriteEndElement()
                    XMLW.WriteStartElement("TaxRate")
                    XMLW.WriteString(Double.Parse(dtFAP(0)("FAP_IVA3")).ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement()
                    XMLW.WriteStartElement("TaxableBase")
                    XMLW.WriteStartElement("TotalAmount")
                    XMLW.WriteString(Double.Parse(dtFAP(0)("FAP_BASE3")).ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement() 'cierro total amount
                    If eqInEur Then
                        XMLW.WriteStartElement("EquivalentInEuros")
                        XMLW.WriteEndElement()
                    End If
                    XMLW.WriteEndElement() 'Cierro el taxable base
                    XMLW.WriteStartElement("TaxAmount")
                    XMLW.WriteStartElement("TotalAmount")
                    XMLW.WriteString(Double.Parse(dtFAP(0)("FAP_IVAIMPORTE3")).ToString("F").Replace(",", "."))
                    XMLW.WriteEndElement() 'cerramos el total  amount del taxamount
                    If eqInEur Then
                        XMLW.WriteStartElement("EquivalentInEuros")
                        XMLW.WriteEndElement()
                    End If
                    XMLW.WriteEndElement() ' cerramos el taxamouint
                    Dim SpecialtaxableBase As Boolean = False
                    If SpecialtaxableBase Then 'para bebidas alcóholicas 
                        XMLW.WriteStartElement("SpecialTaxableBase")
                        XMLW.WriteStartElement("TotalAmount")
                        XMLW.WriteEndElement() 'Cierro totalamount
                        If eqInEur Then
                            XMLW.WriteStartElement("EquivalentInEuros")
                            XMLW.WriteEndElement()
                        End If
                        XMLW.WriteEndElement() 'cerramos special taxable base
                    End If
                    Dim SpecialTaxAmount As Boolean = False
                    If SpecialTaxAmount Then
                        XMLW.WriteStartElement("SpecialTaxAmount")
                        XMLW.WriteStartElement("TotalAmount")
                        XMLW.WriteEndElement() 'cierro totalamount
                        If eqInEur Then
                            XMLW.WriteStartElement("EquivalentInEuros")
                            XMLW.WriteEndElement()
                        End If
                        XMLW.WriteEndElement() 'cerramos special tax amount
                    End If
                    Dim EquivalenceSurcharge As Boolean = False
                    If EquivalenceSurcharge Then
                        XMLW.WriteStartElement("EquivalenceSurcharge") 'solo se utiliza en el régimen especial del comerciante minorista
                        XMLW.WriteEndElement()
                    End If
                    Dim EquivalenceSurchargeAmount As Boolean = False
                    If EquivalenceSurchargeAmount Then
                        XMLW.WriteStartElement("EquivalenceSurchargeAmount")
                        XMLW.WriteStartElement("TotalAmount")
                        XMLW.WriteEndElement()
                        If eqInEur Then
                            XMLW.WriteStartElement("EquivalentInEuros")
                            XMLW.WriteEndElement()
                        End If
                        XMLW.WriteEndElement() 'Cierro equivalence surchargeamount
                    End If
                    XMLW.WriteEndElement() ' cierro Tax
                End If
            End If

            'Si falta algún tipo de IVA en la factura, rellenamos con el tipo de no sujeto (Están exentos los servicios sociales, vivienda subvencionada)
            If (Not IsDBNull(dtFAP(0)("FAP_BASE4")) AndAlso dtFAP(0)("FAP_BASE4") <> 0) OrElse ZeroIvaIteration Then
                ' Base 4 gets code "05" when it is non-zero, or as the fallback when none of bases
                ' 1 to 3 was written. Example: bases 100, 0, null, null give only code "01"; bases
                ' 0, 0, 0, 0 give a single "05" Tax built from the base-4 columns.
                XMLW.WriteStartElement("Tax")
                XMLW.WriteStartElement("TaxTypeCode")
                XMLW.WriteString("05") '                          'Código de impuesto según la tabla 12.1 del apt 12.4.1 de la Guia
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("TaxRate")
                ' In the fallback case the base-4 columns are read even if null; a null value
                ' cannot be converted to a string here, and the final Catch sets errorGen.
                XMLW.WriteString(Double.Parse(dtFAP(0)("FAP_IVA4")).ToString("F").Replace(",", "."))
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("TaxableBase")
                XMLW.WriteStartElement("TotalAmount")
                XMLW.WriteString(Double.Parse(dtFAP(0)("FAP_BASE4")).ToString("F").Replace(",", "."))
                XMLW.WriteEndElement() 'cierro total amount
                If eqInEur Then
                    XMLW.WriteStartElement("EquivalentInEuros")
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement() 'Cierro el taxable base
                XMLW.WriteStartElement("TaxAmount")
                XMLW.WriteStartElement("TotalAmount")
                XMLW.WriteString(Double.Parse(dtFAP(0)("FAP_IVAIMPORTE4")).ToString("F").Replace(",", "."))
                XMLW.WriteEndElement() 'cerramos el total  amount del taxamount
                If eqInEur Then
                    XMLW.WriteStartElement("EquivalentInEuros")
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement() ' cerramos el taxamouint
                Dim SpecialtaxableBase As Boolean = False
                If SpecialtaxableBase Then 'para bebidas alcóholicas 
                    XMLW.WriteStartElement("SpecialTaxableBase")
                    XMLW.WriteStartElement("TotalAmount")
                    XMLW.WriteEndElement() 'Cierro totalamount
                    If eqInEur Then
                        XMLW.WriteStartElement("EquivalentInEuros")
                        XMLW.WriteEndElement()
                    End If
                    XMLW.WriteEndElement() 'cerramos special taxable base
                End If
                Dim SpecialTaxAmount As Boolean = False
                If SpecialTaxAmount Then
                    XMLW.WriteStartElement("SpecialTaxAmount")
                    XMLW.WriteStartElement("TotalAmount")
                    XMLW.WriteEndElement() 'cierro totalamount
                    If eqInEur Then
                        XMLW.WriteStartElement("EquivalentInEuros")
                        XMLW.WriteEndElement()
                    End If
                    XMLW.WriteEndElement() 'cerramos special tax amount
                End If
                Dim EquivalenceSurcharge As Boolean = False
                If EquivalenceSurcharge Then
                    XMLW.WriteStartElement("EquivalenceSurcharge") 'solo se utiliza en el régimen especial del comerciante minorista
                    XMLW.WriteEndElement()
                End If
                Dim EquivalenceSurchargeAmount As Boolean = False
                If EquivalenceSurchargeAmount Then
                    XMLW.WriteStartElement("EquivalenceSurchargeAmount")
                    XMLW.WriteStartElement("TotalAmount")
                    XMLW.WriteEndElement()
                    If eqInEur Then
                        XMLW.WriteStartElement("EquivalentInEuros")
                        XMLW.WriteEndElement()
                    End If
                    XMLW.WriteEndElement() 'Cierro equivalence surchargeamount
                End If
                XMLW.WriteEndElement() ' cierro Tax
            End If
            ' Closes TaxesOutputs; at least one Tax element is inside, because of the fallback
            ' above.
            XMLW.WriteEndElement() 'Cierro el taxes outputs

            'Si existen impuestos retenidos (alquileres, servicios de agente marítimo, servicios mercantiles e inmobilarios y un etc.)

            If ContributingTax Then
                XMLW.WriteStartElement("TaxesWithheld") 'Impuestos retenidos (Facturas de nóminas)
                XMLW.WriteStartElement("Tax")
                XMLW.WriteStartElement("TaxTypeCode")
                XMLW.WriteEndElement() 'tipo impositivo retenido 1-5
                XMLW.WriteStartElement("TaxRate")
                XMLW.WriteEndElement() 'Tanto por uno de retención
                XMLW.WriteStartElement("TaxableBase")
                XMLW.WriteStartElement("TotalAmount")
                XMLW.WriteEndElement()
                If eqInEur Then
                    XMLW.WriteStartElement("EquivalentInEuros")
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("TaxAmount") 'Cuanto se retiene
                XMLW.WriteStartElement("TotalAmount")
                XMLW.WriteEndElement()
                If eqInEur Then
                    XMLW.WriteStartElement("EquivalentInEuros")
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement() ' Cierro tax amount
                XMLW.WriteEndElement() 'Cierro Tax (impuestos retenidos)
                XMLW.WriteEndElement() 'Cierro taxeswithheld
            End If

            'Datos totales Factura
            XMLW.WriteStartElement("InvoiceTotals")

            ' Gross amount is the sum of line amounts computed by LlenalineasVarios, e.g. lines of
            ' 10.50 and 4.25 give "14.75"; nothing here checks it against the footer's
            ' FAP_TOTALBRUTO written below.
            XMLW.WriteStartElement("TotalGrossAmount") 'Total costes parciales
            XMLW.WriteString(ImporteBruto.ToString("F").Replace(",", "."))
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
                XMLW.WriteEndElement() 'Cierro discount
                XMLW.WriteEndElement() 'Cierro es GeneralDiscounts
            End If

            Dim TotalGeneralDiscount As Boolean = False
            If TotalGeneralDiscount Then
                XMLW.WriteStartElement("TotalGeneralDiscounts")
                XMLW.WriteEndElement()
            Else
                ' TotalGeneralDiscounts is False, so the else branch writes a fixed "0.00".
                XMLW.WriteStartElement("TotalGeneralDiscounts")
                XMLW.WriteString("0.00")
                XMLW.WriteEndElement()
            End If

            Dim TotalGeneralSurcharges As Boolean = False 'Incrementos
            XMLW.WriteStartElement("TotalGeneralSurcharges") '(Recargo de equiv, recargo especial por artículos)
            XMLW.WriteString("0.00")
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("TotalGrossAmountBeforeTaxes") 'Importe bruto antes de los impuestos
            ' Both values come straight from the footer row, formatted like the other amounts; a
            ' null value throws and ends in the final Catch.
            XMLW.WriteString(Double.Parse(dtFAP(0)("FAP_TOTALBRUTO")).ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("TotalTaxOutputs") 'Total impuestos repercutidos
            XMLW.WriteString(Double.Parse(dtFAP(0)("FAP_TOTALIMPUESTOS")).ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("TotalTaxesWithheld")
            XMLW.WriteString("0.00")
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("InvoiceTotal") 'Total Factura
            ' InvoiceTotal is the header total Importe; it is not recomputed from the footer, so a
            ' footer of 100 before taxes and 21 in taxes is written as it stands next to whatever
            ' FAC_IMVTO1 holds.
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()

            Dim Subsidies As Boolean = False
            If Subsidies Then
                XMLW.WriteStartElement("Subsidies")
                Dim a As Integer = 1
                For i = 0 To a
                    XMLW.WriteStartElement("Subsidy")
                    XMLW.WriteStartElement("SubsidyDescription")
                    XMLW.WriteEndElement()
                    Dim SubsidyRate As Boolean = False
                    If SubsidyRate Then
                        XMLW.WriteStartElement("SubsidyRate")
                        XMLW.WriteEndElement()
                    End If
                    XMLW.WriteStartElement("SubsidyAmount")
                    XMLW.WriteEndElement()
                    XMLW.WriteEndElement() ' Cierro Subsidy
                Next
                XMLW.WriteEndElement() 'end Subsidies
            End If

            Dim PaymentsOnAccount As Boolean = False
            If PaymentsOnAccount Then
                XMLW.WriteStartElement("PaymentsOnAccount")
                Dim a As Integer = 1
                For i = 0 To a
                    XMLW.WriteStartElement("PaymentOnAccount")
                    XMLW.WriteStartElement("PaymentOnAccountDate")
                    XMLW.WriteEndElement() ' End de PaymentOnAccountDate
                    XMLW.WriteStartElement("PaymentOnAccount")
                    XMLW.WriteEndElement() ' End de PaymentOnAccount
                    XMLW.WriteEndElement() 'end PaymentOnAccount
                Next
                XMLW.WriteEndElement() ' end paymentsonaccount
            End If

            Dim ReimbursableExpenses As Boolean = False
            If ReimbursableExpenses Then
                XMLW.WriteStartElement("ReimbursableExpenses")
                Dim a As Integer = 1
                For i = 0 To a
                    XMLW.WriteStartElement("ReimbursableExpenses")
                    Dim ThirdPartySeller As Boolean = False
                    If ThirdPartySeller Then
                        XMLW.WriteStartElement("ReimbursableExpensesSellerParty") 'Facturación por cuenta de terceros
                        XMLW.WriteStartElement("PersonTypeCode") 'Tipo de persona 1
                        XMLW.WriteEndElement() 'end persontypecode
                        XMLW.WriteStartElement("ResidenceTypeCode") 'Código tipo de residencia
                        XMLW.WriteEndElement() 'Code residence emd
                        XMLW.WriteStartElement("TaxIdentificationNumber") 'NIF/CIF 1
                        XMLW.WriteEndElement() 'number end
                        XMLW.WriteEndElement() 'end thirdparty
                    End If
                    Dim ThirdPartyBuyer As Boolean = False
                    If ThirdPartyBuyer Then
                        XMLW.WriteStartElement("ReimbursableExpensesBuyerParty") 'Facturación por cuenta de terceros
                        XMLW.WriteStartElement("PersonTypeCode") 'Tipo de persona 1
                        XMLW.WriteEndElement() 'end persontypecode
                        XMLW.WriteStartElement("ResidenceTypeCode") 'Código tipo de residencia
                        XMLW.WriteEndElement() 'Code residence emd
                        XMLW.WriteStartElement("TaxIdentificationNumber") 'NIF/CIF 1
                        XMLW.WriteEndElement() 'number end
                        XMLW.WriteEndElement() 'end thirdparty
                    End If
                    Dim IssueDate As Boolean = False
                    If IssueDate Then
                        XMLW.WriteStartElement("IssueDate")
                        XMLW.WriteEndElement()
                    End If
                    Dim InvoiceNumber As Boolean = False
                    If InvoiceNumber Then
                        XMLW.WriteStartElement("InvoiceNumber")
                        XMLW.WriteEndElement()
                    End If
                    If InvoiceSeriesCode Then
                        XMLW.WriteStartElement("InvoiceSeriesCode")
                        XMLW.WriteEndElement()
                    End If

                    XMLW.WriteStartElement("ReimbursableExpensesAmount")
                    XMLW.WriteEndElement()

                    XMLW.WriteEndElement() ' End Reimbursable
                Next
                XMLW.WriteEndElement() ' End reimbursableExpenses
            End If


            Dim TotalFinancialExpenses As Boolean = False ' Se usan cuando se usa el factoring por parte del proveedor (con gastos financieros asociados)
            If TotalFinancialExpenses Then
                XMLW.WriteStartElement("TotalFinancialExpenses")
                XMLW.WriteEndElement()
            End If

            ' Equal to the invoice total, because no payments on account are written.
            XMLW.WriteStartElement("TotalOutstandingAmount") 'Remanente a cobrar (Posteriormente a los pagos a cuenta)
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()

            Dim TotalPaymentsOnAccount As Boolean = False
            If TotalPaymentsOnAccount Then
                XMLW.WriteStartElement("TotalPaymentsOnAccount")
                XMLW.WriteEndElement()
            End If

            Dim AmountsWithheld As Boolean = False 'Remanente a cobrar tras pagos a cuenta y retenciones
            If AmountsWithheld Then
                XMLW.WriteStartElement("AmountsWithheld")
                XMLW.WriteStartElement("WithholdingReason")
                XMLW.WriteEndElement()
                Dim WithholdingRate As Boolean = False
                If WithholdingRate Then
                    XMLW.WriteStartElement("WithholdingRate")
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteStartElement("WithholdingAmount")
                XMLW.WriteEndElement()
                XMLW.WriteEndElement() ' End AmountsWithheld
            End If

            ' Also equal to the invoice total, because no withholdings are written.
            XMLW.WriteStartElement("TotalExecutableAmount") 'Cantidad al portador
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()

            Dim Totalreimbursable As Boolean = False
            If Totalreimbursable Then
                XMLW.WriteStartElement("TotalReimbursableExpenses")
                XMLW.WriteEndElement()
            End If

            XMLW.WriteEndElement() 'end Invoicetotals

            'Forma de pago según establece la guía de factura electrónica
            '01 Efectivo 
            '02 Cheque 
            '04 Transferencia bancaria
            '13 Domiciliación

            XMLW.WriteStartElement("Items")
            ' One InvoiceLine per dtLineas row, in the order of the line query. Indexes follow
            ' LlenalineasVarios: 0 description, 2 quantity, 3 price, 4 total, 5 and 6 discount, 7
            ' gross amount.
            For Each linea In dtLineas.Rows
                XMLW.WriteStartElement("InvoiceLine")

                XMLW.WriteStartElement("ItemDescription")
                ' A null description cannot be converted to String, so the final Catch would set
                ' errorGen.
                XMLW.WriteString(linea(0)) 'Concepto
                XMLW.WriteEndElement() 'Cerramos el concepto

                XMLW.WriteStartElement("Quantity")
                ' Quantity uses the default ToString with no fixed decimals, then a dot: 2.5
                ' becomes "2.5" and 3 stays "3".
                XMLW.WriteString(Double.Parse(linea(2)).ToString.Replace(",", "."))  'Cantidad 
                XMLW.WriteEndElement() 'Cierro quantity

                XMLW.WriteStartElement("UnitPriceWithoutTax")
                ' A missing or non-numeric price is written as "0.000000"; otherwise six decimals,
                ' e.g. 12.3 gives "12.300000".
                If Not linea(3) Is DBNull.Value AndAlso IsNumeric(linea(3)) Then
                    XMLW.WriteString(Double.Parse(linea(3)).ToString("F06").Replace(",", "."))
                Else
                    XMLW.WriteString("0.000000")
                End If
                XMLW.WriteEndElement() ' Cierro unitpricewithouttax

                XMLW.WriteStartElement("TotalCost") 'campo o fórmula Cantidad * UnitPrice
                ' TotalCost is the stored line amount (FAL_IMPORTE), not quantity times price,
                ' formatted with six decimals.
                XMLW.WriteString(Double.Parse(linea(4)).ToString("F06").Replace(",", "."))
                XMLW.WriteEndElement() 'Cierro total cost

                If Not IsNothing(linea(6)) Then
                    ' The discount block needs a value in column 6 (DtoImp); LlenalineasVarios
                    ' stores DBNull there, so lines built by it carry no discount element.
                    If Not IsDBNull(linea(6)) Then
                        XMLW.WriteStartElement("DiscountsAndRebates") 'detalle de descuentos por línea respecto del total del producto
                        XMLW.WriteStartElement("Discount")
                        XMLW.WriteStartElement("DiscountReason")
                        XMLW.WriteString(linea(5))
                        XMLW.WriteEndElement() 'Cerramos el discount particular
                        Dim DiscountRate As Boolean = False
                        If DiscountRate Then
                            XMLW.WriteStartElement("DiscountRate")
                            XMLW.WriteEndElement()
                        End If
                        Dim descuentoimporte = Double.Parse(linea(6))
                        XMLW.WriteStartElement("DiscountAmount") '
                        XMLW.WriteString(descuentoimporte.ToString("F06").Replace(",", "."))
                        XMLW.WriteEndElement() 'Cerramos el discount amount
                        XMLW.WriteEndElement() 'Cerramos el discount
                        XMLW.WriteEndElement() 'Cerramos el descuentosandrebates
                    End If
                End If

                ' This local shadows the ImporteBruto field, so the field summed by
                ' LlenalineasVarios keeps its value.
                Dim ImporteBruto As Double = Double.Parse(linea(7))
                XMLW.WriteStartElement("GrossAmount") 'importe por item (punto de medida)
                XMLW.WriteString(ImporteBruto.ToString("F06").Replace(",", "."))
                XMLW.WriteEndElement() 'Cerramos el gross amount

                ' Each line gets one fixed tax: code "05", rate "0.00", tax "0.00", with the
                ' line's gross amount as the taxable base, whatever codes the footer taxes used.
                XMLW.WriteStartElement("TaxesOutputs") 'impuestos asociado al punto de medida
                XMLW.WriteStartElement("Tax")
                XMLW.WriteStartElement("TaxTypeCode")
                XMLW.WriteString("05")
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("TaxRate")
                XMLW.WriteString("0.00")
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("TaxableBase")

                XMLW.WriteStartElement("TotalAmount")
                XMLW.WriteString(ImporteBruto.ToString("F").Replace(",", "."))
                XMLW.WriteEndElement() 'Cerramos el total amount
                If eqInEur Then
                    XMLW.WriteStartElement("EquivalentInEuros")
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement() 'Cerramos el taxable base

                XMLW.WriteStartElement("TaxAmount")
                XMLW.WriteStartElement("TotalAmount")
                XMLW.WriteString("0.00")
                XMLW.WriteEndElement() 'Cerramos el total amount
                XMLW.WriteEndElement() 'Cerramos el taxamount

                XMLW.WriteEndElement() 'Cerramos el tax
                XMLW.WriteEndElement() 'Cerramos el taxesoutputs
                Dim IT As Boolean = True
                XMLW.WriteEndElement() 'End de invoiceline
            Next

            'Fin de los conceptos
            XMLW.WriteEndElement() 'End Items de la factura

            ' The inner Catch only swallows a failure reading FormaPagoFacturaE itself;
            ' DetallesDePago catches its own errors and sets errorGen, so those still abort the
            ' file.
            Try
                'Metodos para cobro
                If dtAbonados(0)("FormaPagoFacturaE") Is DBNull.Value Then
                    ' No hacemos nada
                Else
                    DetallesDePago(XMLW)
                End If
            Catch
                'No hacemos nada
            End Try

            'Bloque de observaciones legales
            If LegalLiterals Then
                XMLW.WriteStartElement("LegalLiterals")
                Dim a As Integer = 1
                If a > 0 Then
                    For i = 0 To a
                        XMLW.WriteStartElement("LegalReference")
                        XMLW.WriteEndElement() 'End de legalreference
                    Next
                End If
                XMLW.WriteEndElement() 'end legalliterals
            End If
            Dim ExistenciaDatosAdicionales As Boolean = False 'Pasarela de pago, para facturae simplificada
            ' The flag is False and the test is "= False", so AdditionalData and its Extensions
            ' are always written on this path.
            If ExistenciaDatosAdicionales = False Then
                XMLW.WriteStartElement("AdditionalData")

                Dim RelatedInvoiceExistence As Boolean 'Para rectificativas o para corregir errores, no lo tenemos configurado
                If RelatedInvoiceExistence Then
                    XMLW.WriteStartElement("RelatedInvoice")
                    XMLW.WriteEndElement() 'end ralated invoice
                End If

                Dim AdditionalDocumentsExistence As Boolean 'Incluir documentación a la factura
                If AdditionalDocumentsExistence Then
                    XMLW.WriteStartElement("RelatedDocuments")
                    Dim a As Integer = 1
                    For i = 0 To a
                        XMLW.WriteStartElement("Attachment")
                        Dim APNGcompression As Boolean = False
                        If APNGcompression Then
                            XMLW.WriteStartElement("AttachmentCompressionAlgorithm")
                            XMLW.WriteEndElement() 'end Attachmentcompression
                        End If
                        XMLW.WriteStartElement("AttachmentFormat") 'PDF o XML
                        XMLW.WriteEndElement() 'end attachmentformat
                        Dim AttachmentEncoding As Boolean = False
                        If AttachmentEncoding Then
                            XMLW.WriteStartElement("AttachmentEncoding") 'no se usa, ya que está obligado a base64
                            XMLW.WriteEndElement() 'end Attachment Encoding
                        End If
                        Dim AttachmentDescription As Boolean = False
                        If AttachmentDescription Then
                            XMLW.WriteStartElement("AttachmentDescription") 'Descripción del fichero adjunto
                            XMLW.WriteEndElement()
                        End If
                        XMLW.WriteStartElement("AttachmentData") 'codificado en base64
                        XMLW.WriteEndElement()


                        XMLW.WriteEndElement() 'End Attachment
                    Next
                    XMLW.WriteEndElement()

                End If

                Dim AdditionalInformationExistence As Boolean = False
                If AdditionalInformationExistence Then
                    XMLW.WriteStartElement("InvoiceAdditionalInformation")
                    XMLW.WriteEndElement()
                End If

                ' CrearExtensiones writes inside Extensions; on failure it sets errorGen and may
                ' leave elements open, which the constructor's check handles.
                XMLW.WriteStartElement("Extensions")
                CrearExtensiones(XMLW)
                XMLW.WriteEndElement() 'Acaba ext

                'End de AdditionalData
                XMLW.WriteEndElement()
            End If

            'Cerramos el bloque Invoice
            XMLW.WriteEndElement() 'Cierre Invoice
            'Puede haber más bloques Invoice donde cada uno sea una factura y se genere un lote de como máximo 5000 facturas por lote

        Catch ex As Exception
            ' Sets only the flag, with no message; the cause of the exception is not shown to the
            ' user.
            errorGen = True
        End Try

    End Sub

    ''' <summary>
    ''' Writes the utilities extension with the customer's supply data: CUPS, supply address,
    ''' contract references, contracted powers, distributor and tariff. The address parts come from
    ''' the supply fields (Domicilio, NumDomicilio and their extensions) through ExecuteScalar on
    ''' the shared cmd field. Any exception sets errorGen.
    ''' </summary>
    Private Sub CrearExtensiones(ByRef XMLW As Xml.XmlTextWriter)
        Try

            XMLW.WriteStartElement("utilities:UtilitiesExtension ")
            ' The utilities prefix is declared again on this element, in addition to the root
            ' declaration.
            XMLW.WriteAttributeString("xmlns:utilities", "http://www.facturae.es/Facturae/Extensions/Utilities")
            XMLW.WriteStartElement("Version")
            XMLW.WriteString("1.0")
            XMLW.WriteEndElement() 'end version
            XMLW.WriteStartElement("DatosDelSuministro")
            XMLW.WriteStartElement("CUPS")
            ' CUPS is written as is; a null value cannot be converted to String and ends in the
            ' Catch.
            XMLW.WriteString(dtAbonados(0)("CUPS"))
            XMLW.WriteEndElement() 'end cups


            XMLW.WriteStartElement("DireccionSuministro")
            XMLW.WriteStartElement("Direccion")
            ' Looks up the street by the customer's supply city and address code; unlike
            ' CrearDireccion, no street type is prefixed.
            sql = "SELECT NombreCalle FROM Domicilios WHERE Empresa=@Empresa AND Ciudad=@Ciudad AND Codigo=@Codigo"
            cmd = New SqlClient.SqlCommand(sql, db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@Ciudad", SqlDbType.Int).Value = dtAbonados(0)("Ciudad")
            cmd.Parameters.Add("@Codigo", SqlDbType.Int).Value = dtAbonados(0)("Domicilio")
            ' When no row matches, ExecuteScalar returns Nothing, which passes the DBNull test
            ' below and then throws at ToString, ending in the Catch; a matching Domicilios row is
            ' therefore required.
            Dim calle = cmd.ExecuteScalar
            ' Parts are appended with a trailing space each, e.g. street "Mayor", number 12 and
            ' extension "B" give "Mayor 12 B ".
            Dim Dir As String = ""
            If calle IsNot DBNull.Value Then
                Dir &= calle.ToString & " "
            End If
            If dtAbonados(0)("NumDomicilio") Is DBNull.Value = False Then
                Dir &= dtAbonados(0)("NumDomicilio").ToString & " "
            End If
            If dtAbonados(0)("Extnumerodomici1") Is DBNull.Value = False Then
                Dir &= dtAbonados(0)("Extnumerodomici1").ToString & " "
            End If
            If dtAbonados(0)("AmpExtension1") Is DBNull.Value = False Then
                Dir &= dtAbonados(0)("AmpExtension1").ToString & " "
            End If
            XMLW.WriteString(Dir)
            XMLW.WriteEndElement() 'Cierro Dirección

            XMLW.WriteStartElement("CodigoPostal") 'general, sin embargo tenemos almacenado el codigopostal directo.
            ' A missing postal code stops the extension with DireccionSuministro and CodigoPostal
            ' open; errorGen makes the constructor discard the file.
            If dtAbonados(0)("DistriPostal") Is DBNull.Value = False Then
                XMLW.WriteString(dtAbonados(0)("DistriPostal"))
            Else
                errorGen = True
                Exit Sub
            End If

            ' The town query filters only by city code, not by company, unlike the town lookup in
            ' CrearDireccion.
            sql = "SELECT [texto-ciudad] FROM Ciudades WHERE Codigo=@Codigo"
            cmd = New SqlClient.SqlCommand(sql, db)
            cmd.Parameters.Add("@Codigo", SqlDbType.Int).Value = dtAbonados(0)("Ciudad")
            XMLW.WriteEndElement() 'cierro la compación de cp

            ' The town name is looked up by city code alone. When it is null, the numeric Ciudad
            ' code itself is written. When both are missing, the file is cancelled. ExecuteScalar
            ' runs the query again to read the value.
            XMLW.WriteStartElement("Poblacion")
            If cmd.ExecuteScalar IsNot Nothing AndAlso cmd.ExecuteScalar IsNot DBNull.Value Then
                XMLW.WriteString(cmd.ExecuteScalar)
            ElseIf dtAbonados(0)("Ciudad") Is DBNull.Value = False Then
                XMLW.WriteString(dtAbonados(0)("Ciudad"))
            Else
                errorGen = True
                Exit Sub
            End If
            XMLW.WriteEndElement()

            XMLW.WriteStartElement("Provincia")
            ' Province is found by joining the city to its province code; when nothing is found,
            ' the user is warned and "No determinado" is written, and generation continues without
            ' setting errorGen.
            sql = "SELECT TP.[prov-nom] FROM TablaProvincias TP inner join Ciudades C ON TP.[prov-cod]=C.Provincia WHERE C.Codigo=@Codigo"
            cmd = New SqlClient.SqlCommand(sql, db)
            cmd.Parameters.Add("@Codigo", SqlDbType.Int).Value = dtAbonados(0)("Ciudad")
            If cmd.ExecuteScalar IsNot Nothing AndAlso cmd.ExecuteScalar IsNot DBNull.Value Then
                XMLW.WriteString(cmd.ExecuteScalar)
            Else
                MessageBox.Show("La correlación entre la dirección de facturación y la provincia a la que pertenece es incorrecta. Revise los mantenimientos de las tablas ciudades y provincias.", "Welnerio")
                XMLW.WriteString("No determinado")
            End If
            XMLW.WriteEndElement()

            'Pais es constante
            XMLW.WriteStartElement("Pais")
            XMLW.WriteString("ESP")
            XMLW.WriteEndElement()
            XMLW.WriteEndElement() 'cierro la direccion

            XMLW.WriteStartElement("Contrato")
            ' The contract reference is optional and written only when Referenciaext1 has a value.
            If dtAbonados(0)("Referenciaext1") Is DBNull.Value = False Then
                XMLW.WriteStartElement("RefContratoEmpresa")
                XMLW.WriteString(dtAbonados(0)("Referenciaext1"))
                XMLW.WriteEndElement() 'end refContratoEmpresa
            End If
            XMLW.WriteStartElement("ReferenciaPropiaCliente")
            ' The customer code is written as stored, not padded to ten digits as in the file
            ' name.
            XMLW.WriteString(dtAbonados(0)("CodAbonado"))
            XMLW.WriteEndElement()
            XMLW.WriteEndElement() 'end Contrato


            ' The block is written only when at least one of Pot1 to Pot6 is non-zero; if all six
            ' are zero, PotenciasCaudales is left out entirely.
            If Not (dtAbonados(0)("Pot1") = 0 AndAlso dtAbonados(0)("Pot2") = 0 AndAlso dtAbonados(0)("Pot3") = 0 AndAlso dtAbonados(0)("Pot4") = 0 AndAlso dtAbonados(0)("Pot5") = 0 AndAlso dtAbonados(0)("Pot6") = 0) Then
                XMLW.WriteStartElement("PotenciasCaudales")

                For i = 1 To 6

                    ' Each non-zero power becomes one entry, e.g. Pot1 = 3.3 and Pot2 = 0 give a
                    ' single PotenciaCaudal with Tipo "Pot1", Valor "3.3000" and unit "kW".
                    If dtAbonados(0)("Pot" & i) <> 0 Then

                        XMLW.WriteStartElement("PotenciaCaudal")
                        XMLW.WriteStartElement("Tipo")
                        XMLW.WriteString("Pot" & i)
                        XMLW.WriteEndElement()
                        XMLW.WriteStartElement("Valor")
                        XMLW.WriteString(Double.Parse(dtAbonados(0)("Pot" & i)).ToString("F04").Replace(",", "."))
                        XMLW.WriteEndElement()
                        XMLW.WriteStartElement("UnidadMedida")
                        XMLW.WriteString("kW")
                        XMLW.WriteEndElement()
                        XMLW.WriteEndElement() 'end PotenciaCaudal

                    End If

                Next

                XMLW.WriteEndElement() 'end PotenciasCaudales
            End If

            If dtDist.Rows.Count = 0 Then
            Else
                XMLW.WriteStartElement("Distribuidora")
                ' The distributor name is cut to its first 30 characters before being written.
                Dim aux As String = dtDist(0)("Nombre").ToString
                If aux.Length > 30 Then
                    aux = aux.Substring(0, 30)
                End If
                XMLW.WriteString(aux)
                XMLW.WriteEndElement() '
            End If

            If dtAbonados(0)("TarifaPeaje") Is DBNull.Value Then
            Else
                XMLW.WriteStartElement("Tarifa")
                XMLW.WriteStartElement("CodigoTarifa")
                ' The global CoD chooses the source table: "D" reads Descripcion from
                ' EstructuraTarifasPeajes by Tarifa, any other value reads Texto from
                ' TARIFASPEAJES by Codigo.
                If CoD = "D" Then
                    sql = "SELECT Descripcion FROM EstructuraTarifasPeajes WHERE Empresa=@Empresa AND Tarifa=@Codigo"
                Else
                    sql = "SELECT Texto FROM TARIFASPEAJES WHERE Empresa = @Empresa AND Codigo=@Codigo"
                End If

                cmd = New SqlClient.SqlCommand(sql, db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@Codigo", SqlDbType.Int).Value = dtAbonados(0)("TarifaPeaje")
                ' With no matching row the result is Nothing and Length throws, while a null value
                ' fails the conversion to String; both end in the Catch, so the tariff row must
                ' exist with text.
                Dim tarifa As String = cmd.ExecuteScalar
                ' The tariff code is cut to ten characters, e.g. "ABCDEFGHIJKL" becomes
                ' "ABCDEFGHIJ".
                If tarifa.Length > 10 Then
                    tarifa = tarifa.Substring(0, 10)
                End If

                XMLW.WriteString(tarifa)
                XMLW.WriteEndElement()
                XMLW.WriteEndElement()
            End If


            XMLW.WriteEndElement() 'End de datosdelsuministro
            XMLW.WriteEndElement() 'EndUtilitiesExtension
        Catch ex As Exception
            ' On any failure the extension is left open and the flag makes the constructor abort.
            errorGen = True
        End Try
    End Sub


    ''' <summary>
    ''' Writes LegalEntity or Individual for the party, followed by its address and contact details,
    ''' and closes that element; the caller closes the party itself. juridica and spain come from
    ''' the NIF classification in CrearPartes.
    ''' </summary>
    Private Sub CrearPersona(seller As Boolean, juridica As Boolean, spain As Boolean, ByRef XMLW As Xml.XmlTextWriter)
        Try
            Dim razonSocial As String = ""
            Dim nombreComercial As String = ""
            Dim Nombre As String = ""
            Dim Ape1 As String = ""
            Dim Ape2 As String = ""
            ' For the seller only the corporate name is loaded, so a seller whose NIF is classed
            ' as an individual gets the warning below and empty name elements.
            If seller Then
                razonSocial = Emp.Nombre
            Else
                razonSocial = dtAbonados(0)("NombreAbonado").ToString
                Nombre = dtAbonados(0)("Nombre").ToString
                Ape1 = dtAbonados(0)("Apellido1").ToString
                Ape2 = dtAbonados(0)("Apellido2").ToString
            End If

            If juridica Then
                XMLW.WriteStartElement("LegalEntity")
                XMLW.WriteStartElement("CorporateName") 'Razón social
                XMLW.WriteString(razonSocial)
                XMLW.WriteEndElement()

                Dim ExistenciaTradeName As Boolean = False
                If ExistenciaTradeName Then
                    XMLW.WriteStartElement("TradeName") 'Nombre comercial
                    XMLW.WriteString(nombreComercial)
                    XMLW.WriteEndElement()
                End If

                'Lístamos los datos del registro
                If seller Then
                    ' Only the seller's registration data is requested; DatosRegistro writes
                    ' nothing while its Recordbool flag is False.
                    DatosRegistro(XMLW, seller)
                End If
                Dim AdministrationExistence As Boolean = False
                If AdministrationExistence Then
                    DatosRegistro(XMLW, False) 'En la parte de datos de registro suponemos el bloque particular de datos de la Administración
                End If
            Else
                ' Both parts are required for a valid individual, but the check only warns: the
                ' elements are still written, possibly empty.
                If Nombre = "" Or Ape1 = "" Then
                    MessageBox.Show("El nombre y apellidos del cliente no están correctamente insertados en los campos correspondientes de la base de datos. La factura no se generará correctamente. Por favor revise los datos en la base de datos", "Welnerio - Error en la base de datos")
                End If
                XMLW.WriteStartElement("Individual")

                XMLW.WriteStartElement("Name")
                XMLW.WriteString(Nombre)
                XMLW.WriteEndElement() 'ends <Name>

                XMLW.WriteStartElement("FirstSurname")
                XMLW.WriteString(Ape1)
                XMLW.WriteEndElement() 'Ends <Firstsurname>

                ' SecondSurname is optional and left out when the customer has no second surname.
                If Ape2 <> "" Then
                    XMLW.WriteStartElement("SecondSurname")
                    XMLW.WriteString(Ape2)
                    XMLW.WriteEndElement() 'Ends <SecondSurname>
                End If
            End If

            ' Order matters for the schema: address after the name block, then contact details,
            ' both nested inside LegalEntity or Individual.
            CrearDireccion(seller, spain, XMLW, False) 'creamos el bloque de direcciones con los datos del emisor.

            CrearDetallesContacto(XMLW, seller, False) 'Llamamos al módulo para elaborar los datos de contacto.

            XMLW.WriteEndElement() ' cerramos ya personajurídica.
        Catch ex As Exception
            ' Any failure here leaves the party open; the flag makes the constructor discard the
            ' file.
            errorGen = True
        End Try

    End Sub

    ''' <summary>
    ''' Recordbool is False, so no RegistrationData is written; when enabled, each inner flag would
    ''' add one registration element.
    ''' </summary>
    Private Sub DatosRegistro(ByRef XMLW As Xml.XmlTextWriter, Optional seller As Boolean = False)
        Try
            Dim Recordbool As Boolean = False
            If Recordbool Then
                XMLW.WriteStartElement("RegistrationData")
                Dim book As Boolean = False
                If book Then
                    XMLW.WriteStartElement("Book")
                    XMLW.WriteString("Libro")
                    XMLW.WriteEndElement()
                End If

                Dim RegOfCompLoc As Boolean = False
                If RegOfCompLoc Then
                    XMLW.WriteStartElement("RegisterOfCompaniesLocation")
                    XMLW.WriteString("Registro Mercantil")
                    XMLW.WriteEndElement()
                End If

                Dim Sheet As Boolean = False
                If Sheet Then
                    XMLW.WriteStartElement("Sheet")
                    XMLW.WriteString("Hoja")
                    XMLW.WriteEndElement()
                End If

                Dim Folio As Boolean = False
                If Folio Then
                    XMLW.WriteStartElement("Folio")
                    XMLW.WriteString("Folio")
                    XMLW.WriteEndElement()
                End If

                Dim Section As Boolean = False
                If Section Then
                    XMLW.WriteStartElement("Section")
                    XMLW.WriteString("Sección")
                    XMLW.WriteEndElement()
                End If

                Dim Volume As Boolean = False
                If Volume Then
                    XMLW.WriteStartElement("Volume")
                    XMLW.WriteString("Tomo")
                    XMLW.WriteEndElement()
                End If

                Dim DetDesc As Boolean = False
                If DetDesc Then
                    XMLW.WriteStartElement("AdditionalRegistrationData")
                    XMLW.WriteString("Otros datos registrales")
                    XMLW.WriteEndElement()
                End If

                XMLW.WriteEndElement() ' End RegistrationData

            End If
        Catch ex As Exception
            errorGen = True
        End Try

    End Sub

    ''' <summary>
    ''' Writes AddressInSpain or OverseasAddress. The seller's values come from Emp; the buyer's
    ''' come from customer fields turned into text through street, town and province lookups. Every
    ''' caller in this class passes suministro as False, so the buyer path uses the billing or
    ''' holder address.
    ''' </summary>
    Private Sub CrearDireccion(seller As Boolean, spain As Boolean, ByRef XMLW As Xml.XmlTextWriter, Optional suministro As Boolean = False)
        Try
            Dim dtCalle As New DataTable

            Dim direc As String
            Dim cp As String
            Dim ciudad As String
            Dim provincia As String

            ' The seller's address comes from Empresa, whose province may be "Pendiente
            ' determinar" when its lookup failed.
            If seller Then 'creamos la parte de la parte emisora
                direc = Emp.Domicilio
                cp = Emp.CP
                ciudad = Emp.Ciudad
                provincia = Emp.Provincia
            Else
                Dim calle As Integer
                Dim cd As Integer
                Dim prov As Integer
                Dim num As String
                If suministro Then
                    calle = dtAbonados(0)("Direccion")
                    num = dtAbonados(0)("NumDomicilio").ToString & " " & dtAbonados(0)("ExtNumeroDomici1").ToString & " " & dtAbonados(0)("AmpExtension1").ToString
                    cd = dtAbonados(0)("Ciudad")
                    prov = dtAbonados(0)("Provincia")
                    cp = dtAbonados(0)("DistriPostal")
                Else
                    ' CalleFactu null or 0 means no separate billing address, so the holder fields
                    ' are used; any other code switches every part to the Factu fields.
                    If dtAbonados(0)("CalleFactu") Is DBNull.Value OrElse dtAbonados(0)("CalleFactu") = 0 Then 'Si en facturación tiene 0 registrado no hemos cambiado a otra dirección. Facturación es la misma que del titular
                        calle = dtAbonados(0)("CalleTitular")
                        ' The number is built from three parts joined by spaces, e.g. "12", "B"
                        ' and an empty third part give "12 B ".
                        num = dtAbonados(0)("NumeroTitular").ToString & " " & dtAbonados(0)("ExtensionTitular").ToString & " " & dtAbonados(0)("Aclaradortitular").ToString
                        cd = dtAbonados(0)("PoblacionTitular")
                        prov = dtAbonados(0)("ProvinciaTitular")
                        cp = dtAbonados(0)("CodigoPostalTitular")
                    Else
                        calle = dtAbonados(0)("CalleFactu")
                        num = dtAbonados(0)("NumeroFactu").ToString & " " & dtAbonados(0)("ExtensionFactu").ToString
                        cd = dtAbonados(0)("CiudadFactu")
                        prov = dtAbonados(0)("ProvinciaFactu")
                        cp = dtAbonados(0)("CodPostalFactu")
                    End If
                End If
                ' The street text is the street type, a dot and the name: "C" and "Mayor" give "C.
                ' Mayor", and a null type gives ". Mayor".
                Dim cmdCalle As New SqlClient.SqlCommand("SELECT ISNULL(TipoCalle, '') + '. '+ NombreCalle FROM domicilios WHERE Empresa = @Empresa AND Ciudad = @Ciudad AND Codigo = @Codigo", db)
                cmdCalle.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmdCalle.Parameters.Add("@Ciudad", SqlDbType.Int).Value = cd
                cmdCalle.Parameters.Add("@Codigo", SqlDbType.Int).Value = calle
                Dim calleS = cmdCalle.ExecuteScalar
                ' Town and province lookups are filtered by company as well as by code.
                Dim cmdCiudad As New SqlClient.SqlCommand("SELECT [texto-ciudad] FROM Ciudades WHERE Empresa = @Empresa AND Codigo = @Codigo", db)
                cmdCiudad.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmdCiudad.Parameters.Add("@Codigo", SqlDbType.Int).Value = cd
                Dim ciudadS = cmdCiudad.ExecuteScalar
                Dim cmdProvincia As New SqlClient.SqlCommand("SELECT [prov-nom] FROM TablaProvincias WHERE [prov-emp] = @Empresa AND [prov-cod] = @Codigo", db)
                cmdProvincia.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmdProvincia.Parameters.Add("@Codigo", SqlDbType.Int).Value = prov
                Dim provinciaS = cmdProvincia.ExecuteScalar

                ' When a lookup finds no row its result is Nothing and ToString throws, so the
                ' Catch below shows the message and sets errorGen.
                direc = calleS.ToString & " " & num
                ciudad = ciudadS.ToString
                provincia = provinciaS.ToString
            End If

            ' spain comes from the NIF's first character in CrearPartes, not from the address
            ' data.
            If spain Then
                XMLW.WriteStartElement("AddressInSpain")
                XMLW.WriteStartElement("Address")
                XMLW.WriteString(direc)
                XMLW.WriteEndElement() 'Fin del tag <Address> en la que se almacena la dirección completa
                XMLW.WriteStartElement("PostCode")
                XMLW.WriteString(cp)
                XMLW.WriteEndElement() 'Fin del tag <postcode>
                XMLW.WriteStartElement("Town")
                XMLW.WriteString(ciudad)
                XMLW.WriteEndElement() 'Fin del tag <town>
                XMLW.WriteStartElement("Province")
                XMLW.WriteString(provincia)
                XMLW.WriteEndElement() 'cerramos provincia
                XMLW.WriteStartElement("CountryCode") 'Código de país
                XMLW.WriteString("ESP")
                XMLW.WriteEndElement() 'cerramos País donde tiene lugar la operación
                XMLW.WriteEndElement()
            Else 'En caso de que sea extranjero, especificar los datos fuera de España
                XMLW.WriteStartElement("OverseasAddress")
                XMLW.WriteStartElement("Address")
                XMLW.WriteString(direc)
                XMLW.WriteEndElement()  'end de adress

                XMLW.WriteStartElement("PostCodeAndTown") 'Localidad aquí
                ' Postal code and town are joined with " - ", e.g. "08001" and "Barcelona" give
                ' "08001 - Barcelona".
                XMLW.WriteString(cp & " - " & ciudad)
                XMLW.WriteEndElement() 'Fin de postocade y town

                XMLW.WriteStartElement("Province")
                XMLW.WriteString(provincia)
                XMLW.WriteEndElement() 'end de provincia

                XMLW.WriteStartElement("CountryCode") 'Código de país
                XMLW.WriteString("Not Implemented yet")
                XMLW.WriteEndElement() 'cerramos País donde tiene lugar la operación
                XMLW.WriteEndElement()
            End If
        Catch ex As Exception
            ' This handler shows the message and raises errorGen, so the constructor cancels the
            ' file.
            MessageBox.Show(ex.Message, "Welnerio")
            errorGen = True
        End Try
    End Sub

    ''' <summary>
    ''' Writes ContactDetails for the seller from Empresa, or for the buyer from Abonados, with each
    ''' field included only when it is non-blank. There is no Try here, so errors reach the caller's
    ''' handler. The element is skipped completely when the query returns no row.
    ''' </summary>
    Private Sub CrearDetallesContacto(ByRef XMLW As Xml.XmlTextWriter, Seller As Boolean, Optional cnocnae As Boolean = False)
        XMLW.Formatting = System.Xml.Formatting.Indented
        XMLW.Indentation = 4

        ' Both queries return columns named tel, fax, email and web; the buyer's web is the
        ' literal ' ', which trims to empty, so WebAddress is never written for the buyer.
        If Seller Then sql = "Select tel, fax, email, web from Empresa where CodigoEmpresa = @Empresa" Else sql = "select tel1 as tel, fax, [E-mail] as email, ' ' as web from abonados WHERE empresa=@Empresa AND CodAbonado=@CodAbonado"
        cmd = New SqlClient.SqlCommand(sql, db)
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        If Seller = False Then cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = dtAbonados(0)("CodAbonado")
        Dim dtContact As New DataTable
        da = New SqlClient.SqlDataAdapter(cmd)
        da.Fill(dtContact)
        ' Returning before ContactDetails is opened keeps the writer balanced when there is no
        ' contact row.
        If dtContact.Rows.Count = 0 Then Exit Sub

        XMLW.WriteStartElement("ContactDetails")

        ' Null and whitespace-only values are both skipped, e.g. a telephone of "   " writes
        ' nothing.
        If dtContact(0)("tel") IsNot DBNull.Value Then
            If dtContact(0)("tel").ToString.Trim <> "" Then
                XMLW.WriteStartElement("Telephone")
                XMLW.WriteString(dtContact(0)("tel"))
                XMLW.WriteEndElement()
            End If
        End If

        If dtContact(0)("fax") Is DBNull.Value = False Then
            If dtContact(0)("Fax").ToString.Trim <> "" Then
                XMLW.WriteStartElement("TeleFax")
                XMLW.WriteString(dtContact(0)("fax"))
                XMLW.WriteEndElement()
            End If
        End If

        If dtContact(0)("web") Is DBNull.Value = False Then
            If dtContact(0)("web").ToString.Trim <> "" Then
                XMLW.WriteStartElement("WebAddress")
                XMLW.WriteString(dtContact(0)("web"))
                XMLW.WriteEndElement()
            End If
        End If

        If dtContact(0)("email") Is DBNull.Value = False Then
            If dtContact(0)("email").ToString.Trim <> "" Then
                XMLW.WriteStartElement("ElectronicMail")
                XMLW.WriteString(dtContact(0)("email"))
                XMLW.WriteEndElement()
            End If
        End If

        Dim ContactPersons = False
        If ContactPersons Then
            XMLW.WriteStartElement("ContactPersons")
            XMLW.WriteString("Personas de contacto")
            XMLW.WriteEndElement()
        End If
        ' Only the AdmCenter loop in CrearPartes passes True (for the buyer); CrearPersona passes
        ' False, so CNAE does not appear in the person block.
        If cnocnae Then
            If dtAbonados(0)("CNAE") IsNot DBNull.Value Then
                XMLW.WriteStartElement("CnoCnae")
                XMLW.WriteString(dtAbonados(0)("CNAE"))
                XMLW.WriteEndElement()
            End If
        End If

        Dim INETownCode As Boolean = False
        If INETownCode Then
            XMLW.WriteStartElement("INETownCode")
            XMLW.WriteString("Codigo INE de la poblacion")
            XMLW.WriteEndElement()
        End If
        Dim AdditionalContactDetails As Boolean = False
        If AdditionalContactDetails Then
            XMLW.WriteStartElement("AdditionalContactDetails")
            XMLW.WriteString("Otros datos de contacto")
            XMLW.WriteEndElement()
        End If

        ' Closes ContactDetails; the caller's element stays open.
        XMLW.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Writes PaymentDetails with one installment: due date FAC_VTO1, amount Importe and the
    ''' customer's payment method. Method 4 adds the account to be credited and method 2 the account
    ''' to be debited. Missing data leads to a message and a return before anything is written, so
    ''' the invoice goes out without payment details.
    ''' </summary>
    Private Sub DetallesDePago(ByRef XMLW As Xml.XmlTextWriter)
        Try
            Dim legalobligatory As Boolean = False 'En (Taxes and charges calculation) se establece la forma de formar el IVA en la factura y en función de las keywords definidas se habilitan unos campos u otros según situación.
            Dim SWIFTsi As Boolean = False 'En las facturas emitidas hoy (2017), se emplea IBAN. En factura-E ya se emplea como vía preferente el sistema SWIFT
            Dim debit As Boolean = False 'Domiciliación bancaria
            ' The customer's payment method decides the account block: 2 sets debit, 4 sets
            ' legalobligatory, and any other value writes only the installment.
            Dim MeansOfPayment As Integer = dtAbonados(0)("FormaPagoFacturaE")
            Select Case MeansOfPayment
                Case 2
                    debit = True
                Case 4
                    legalobligatory = True
                Case Else
                    legalobligatory = False
                    debit = False
            End Select

            Dim vto As DateTime
            Dim vtoS As String
            Dim vtodias As Integer = 20

            'First of all se crearán subcampos que estarán subordinados a la selección de la forma pago.
            If dtFAC(0)("FAC_VTO1") Is DBNull.Value Or Not IsDate(dtFAC(0)("FAC_VTO1")) Then
                ' Both sides of Or are evaluated; IsDate is False for DBNull, so a null date
                ' reaches this message. The return happens before PaymentDetails is opened and
                ' does not set errorGen.
                MessageBox.Show("La fecha de vencimiento de pago para la factura " & NumFactura & " no está especificada. La factura se va a emitir sin detalles de pago." & vbNewLine &
                                             "Revise el mantenimiento de facturas para la factura" & NumFactura & " y genere la factura de nuevo.", "Welnerio")
                Exit Sub
            Else
                vto = dtFAC(0)("FAC_VTO1")
            End If

            ' For methods 2 and 4 at least one of IBAN or NumCuenta must be present; otherwise the
            ' section is left out with a message, and generation continues.
            If MeansOfPayment = 2 Or MeansOfPayment = 4 Then 'Transferencia bancaria o domiciliación bancaria o adeudo en cuenta
                If dtAbonados(0)("IBAN") Is DBNull.Value AndAlso dtAbonados(0)("NumCuenta") Is DBNull.Value Then
                    MessageBox.Show("No se ha encontrado IBAN o número de cuenta para el cliente " & cliente & ". La factura " & NumFactura & " se va a emitir sin detalles de pago." & vbNewLine &
                                          "Revise el mantenimiento para el cliente " & cliente & " y genere la factura de nuevo.", "Welnerio")
                    Exit Sub
                End If
            End If

            XMLW.WriteStartElement("PaymentDetails")
            XMLW.WriteStartElement("Installment")
            XMLW.WriteStartElement("InstallmentDueDate")
            ' Due date in ISO form, the same format as IssueDate.
            XMLW.WriteString(vto.ToString("yyyy-MM-dd"))
            XMLW.WriteEndElement()
            XMLW.WriteStartElement("InstallmentAmount")
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()
            XMLW.WriteStartElement("PaymentMeans")
            ' Padded to two digits: method 4 gives "04", while 13 stays "13".
            XMLW.WriteString(MeansOfPayment.ToString.PadLeft(2, "0")) 'Facturas formato de pago según la siguiente tabla
            XMLW.WriteEndElement()

            If legalobligatory Then
                XMLW.WriteStartElement("AccountToBeCredited") 'Cuenta corriente del proveedor/prestador (donde se hará pago)
                ' A blank IBAN falls back to NumCuenta here; if NumCuenta is then null, the
                ' conversion throws and the Catch sets errorGen.
                If dtAbonados(0)("IBAN") IsNot DBNull.Value AndAlso dtAbonados(0)("IBAN").ToString.Trim <> "" Then
                    XMLW.WriteStartElement("IBAN")  'Campo obligatorio
                    XMLW.WriteString(dtAbonados(0)("IBAN"))
                    XMLW.WriteEndElement()
                Else
                    XMLW.WriteStartElement("AccountNumber")
                    XMLW.WriteString(dtAbonados(0)("NumCuenta"))
                    XMLW.WriteEndElement()
                End If

                Dim BankCode As Boolean = False
                If BankCode Then
                    XMLW.WriteStartElement("BankCode")
                    XMLW.WriteString("Código de la entidad financiera")
                    XMLW.WriteEndElement()
                End If

                Dim BranchCode As Boolean = False
                If BranchCode Then
                    XMLW.WriteStartElement("BranchCode")
                    XMLW.WriteString("Código de la oficina de la entidad financiera")
                    XMLW.WriteEndElement()
                End If

                Dim OtherTypeAddress As Boolean = False
                If OtherTypeAddress Then
                    Dim BranchInSpain As Boolean
                    If BranchInSpain = True Then
                        XMLW.WriteStartElement("BranchInSpainAddress")
                        XMLW.WriteStartElement("Address")
                        XMLW.WriteString("Direccion")
                        XMLW.WriteEndElement()
                        XMLW.WriteStartElement("PostCode") 'Código postal asignado por los servicios de Correos (sin dobles espacios al principio.)
                        XMLW.WriteString("Código Postal asignado por Correos.")
                        XMLW.WriteEndElement() ' Cierra etiqueta codigo postal
                        XMLW.WriteStartElement("Town")
                        XMLW.WriteString("Población")
                        XMLW.WriteEndElement() 'Cerramos Town.
                        XMLW.WriteStartElement("Province")
                        XMLW.WriteString("Provincia")
                        XMLW.WriteEndElement() 'Fin Provincia
                        XMLW.WriteStartElement("CountryCode")
                        XMLW.WriteString("Código Pais")
                        XMLW.WriteEndElement()  'Fin Countrycode (codigo del país tal y  como lo define la isp 3166)
                        XMLW.WriteEndElement() 'fin branchinspainaddress
                    Else
                        XMLW.WriteStartElement("OverseasBranchAddress")
                        XMLW.WriteStartElement("Address")
                        XMLW.WriteString("Dirección")
                        XMLW.WriteEndElement() 'Fin de Adress
                        XMLW.WriteStartElement("PostCodeAndTown")
                        XMLW.WriteString("Población y código postal")
                        XMLW.WriteEndElement() 'fin de POstCodeAnd Town
                        XMLW.WriteStartElement("Province")
                        XMLW.WriteString("Provincia")
                        XMLW.WriteEndElement() 'fin provincia
                        XMLW.WriteStartElement("CountryCode")
                        XMLW.WriteString("Código País")
                        XMLW.WriteEndElement() 'cierra codigo del pais
                        XMLW.WriteEndElement() 'cierre overseas branch
                    End If
                End If

                ' BIC is added to the credited account only when CodigoBIC is non-blank.
                If dtAbonados(0)("CodigoBIC") IsNot DBNull.Value Then
                    If dtAbonados(0)("CodigoBIC").ToString.Trim <> "" Then
                        XMLW.WriteStartElement("BIC")  'Campo obligatorio
                        XMLW.WriteString(dtAbonados(0)("CodigoBIC"))
                        XMLW.WriteEndElement()
                    End If
                End If
                XMLW.WriteEndElement() 'Fin de accounttobecredited
            End If

            Dim PaymentReconciliationRef As Boolean = False
            If PaymentReconciliationRef Then
                XMLW.WriteStartElement("PaymentReconciliationReference") 'Código para identificar transferencia. básico importe y identificación de la factura
                XMLW.WriteString(dtFAC(0)("FAC_NUMERO")) 'Campo obligatorio
                XMLW.WriteEndElement()
            End If

            If debit Then
                XMLW.WriteStartElement("AccountToBeDebited") 'cuenta corriente del cliente

                ' Unlike the credited branch, only null is tested here, so a blank IBAN is written
                ' as an empty IBAN element.
                If dtAbonados(0)("IBAN") IsNot DBNull.Value Then
                    XMLW.WriteStartElement("IBAN")  'Campo obligatorio
                    XMLW.WriteString(dtAbonados(0)("IBAN"))
                    XMLW.WriteEndElement()
                Else
                    XMLW.WriteStartElement("AccountNumber")
                    XMLW.WriteString(dtAbonados(0)("NumCuenta"))
                    XMLW.WriteEndElement()
                End If

                Dim BankCode As Boolean = False
                If BankCode Then
                    XMLW.WriteStartElement("BankCode")
                    XMLW.WriteString("Código de la entidad financiera")
                    XMLW.WriteEndElement()
                End If

                Dim BranchCode As Boolean = False
                If BranchCode Then
                    XMLW.WriteStartElement("BranchCode")
                    XMLW.WriteString("Código de la oficina de la entidad financiera")
                    XMLW.WriteEndElement()
                End If

                Dim OtherTypeAddress As Boolean = False
                If OtherTypeAddress Then
                    Dim BranchInSpain As Boolean
                    If BranchInSpain = True Then
                        XMLW.WriteStartElement("BranchInSpainAddress")
                        XMLW.WriteStartElement("Address")
                        XMLW.WriteString("Direccion")
                        XMLW.WriteEndElement()
                        XMLW.WriteStartElement("PostCode") 'Código postal asignado por los servicios de Correos (sin dobles espacios al principio.)
                        XMLW.WriteString("Código Postal asignado por Correos.")
                        XMLW.WriteEndElement() ' Cierra etiqueta codigo postal
                        XMLW.WriteStartElement("Town")
                        XMLW.WriteString("Población")
                        XMLW.WriteEndElement() 'Cerramos Town.
                        XMLW.WriteStartElement("Province")
                        XMLW.WriteString("Provincia")
                        XMLW.WriteEndElement() 'Fin Provincia
                        XMLW.WriteStartElement("CountryCode")
                        XMLW.WriteString("Código Pais")
                        XMLW.WriteEndElement()  'Fin Countrycode (codigo del país tal y  como lo define la isp 3166)
                        XMLW.WriteEndElement() 'fin branchinspainaddress
                    Else
                        XMLW.WriteStartElement("OverseasBranchAddress")
                        XMLW.WriteStartElement("Address")
                        XMLW.WriteString("Dirección")
                        XMLW.WriteEndElement() 'Fin de Adress
                        XMLW.WriteStartElement("PostCodeAndTown")
                        XMLW.WriteString("Población y código postal")
                        XMLW.WriteEndElement() 'fin de POstCodeAnd Town
                        XMLW.WriteStartElement("Province")
                        XMLW.WriteString("Provincia")
                        XMLW.WriteEndElement() 'fin provincia
                        XMLW.WriteStartElement("CountryCode")
                        XMLW.WriteString("Código País")
                        XMLW.WriteEndElement() 'cierra codigo del pais
                        XMLW.WriteEndElement() 'cierre overseas branch
                    End If
                End If

                If SWIFTsi Then
                    XMLW.WriteStartElement("BIC")
                    XMLW.WriteString("Codigo SWIFT")
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement()
            End If

            'End de la gestión de cobro detalles de importe e identificación
            ' Ahora las observaciones de cobro y los identificadores de la operación.
            Dim CollectionAdditionalInformation As Boolean = False
            If CollectionAdditionalInformation Then
                XMLW.WriteStartElement("CollectionAdditionalInformation")
                XMLW.WriteString("Observaciones de cobro")
                XMLW.WriteEndElement()
            End If
            Dim RegulatoryReportingData As Boolean = False
            If RegulatoryReportingData Then
                XMLW.WriteStartElement("RegulatoryReportingData")
                XMLW.WriteString("Código Estadístico")
                XMLW.WriteEndElement()
            End If
            Dim DebitOR As Boolean = False
            If DebitOR Then
                XMLW.WriteStartElement("DebitReconciliationReference") 'Referencia del pagador en SEPA
                XMLW.WriteString("Referencia del pagador")
                XMLW.WriteEndElement() 'End de debit reference
            End If
            ' Closes Installment and PaymentDetails, which were opened before any optional block.
            XMLW.WriteEndElement() 'end Installment
            XMLW.WriteEndElement() 'End paymentdetails
        Catch
            ' Errors after PaymentDetails was opened leave it unclosed; the flag makes the
            ' constructor abort.
            errorGen = True
        End Try
    End Sub

    ''' <summary>
    ''' Copies the invoice lines into dtLineas with a fixed column layout and sums their amounts
    ''' into ImporteBruto. There is no Try, so an error here reaches the constructor's handler.
    ''' </summary>
    Private Sub LlenalineasVarios()
        ' Column order is the contract with CrearCuerpoFacturas, which reads columns by index;
        ' adding them a second time would throw a duplicate-name error.
        dtLineas.Columns.Add("Concepto", GetType(String))
        dtLineas.Columns.Add("Unidad", GetType(String))
        dtLineas.Columns.Add("Cantidad", GetType(Double))
        dtLineas.Columns.Add("Precio", GetType(Double))
        dtLineas.Columns.Add("Total", GetType(Double))
        dtLineas.Columns.Add("DtoText", GetType(String))
        dtLineas.Columns.Add("DtoImp", GetType(Double))
        dtLineas.Columns.Add("ImporteBruto", GetType(Double))

        ' Reset before summing, so the total covers only this invoice's lines.
        ImporteBruto = 0

        ' Lines keep the order of the FACTURAS_LINEA query, which has no ORDER BY.
        For i = 0 To dtFAL.Rows.Count - 1
            Dim Sum = dtLineas.NewRow

            Sum("Concepto") = dtFAL(i)("FAL_DESCRIPCION")
            ' Unit, discount text and discount amount are always stored as DBNull, so no line
            ' carries a discount block.
            Sum("Unidad") = DBNull.Value
            Sum("Cantidad") = dtFAL(i)("FAL_CANTIDAD")
            Sum("Precio") = dtFAL(i)("FAL_PRECIO")
            Sum("Total") = dtFAL(i)("FAL_IMPORTE")
            Sum("DtoText") = DBNull.Value
            Sum("DtoImp") = DBNull.Value
            'Cualquier línea de descuento en negativo debe llevar el atributo SpecialTaxable base en negativo y el signo negativo, en la cantidad, coste o precio unit
            Sum("ImporteBruto") = dtFAL(i)("FAL_IMPORTE")
            ' Late-bound addition of the stored amount, e.g. 10.50 + 4.25 = 14.75; a null
            ' FAL_IMPORTE cannot be added to a Double and throws.
            ImporteBruto += Sum("ImporteBruto")
            dtLineas.Rows.Add(Sum)

        Next
    End Sub

    ''' <summary>
    ''' Loads the issuing company's name, NIF, postcode, city, street and province once, when
    ''' constructed, and exposes them through read-only getters.
    ''' </summary>
    Public Class Empresa
        Public strNombre, strNIF, strCP, strCiudad, strDomicilio, strProvincia As String
        Dim dtEmpresa As New DataTable
        ''' <summary>
        ''' Reads row 0 without checking the row count, so an empty Empresa table throws here. This
        ''' runs from FacturaEVarios' field initializer, before that constructor's Try.
        ''' </summary>
        Public Sub New()
            Dim sql As String = "select NombreEmpresa, NIF, CodPostal, ciudad, domicilio " &
                                                           "from Empresa where CodigoEmpresa = @Empresa"
            Dim cmd As New SqlClient.SqlCommand(sql, db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa

            Dim da As New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtEmpresa)

            ' Every selected column must be non-blank; the first empty one shows a message and
            ' returns, leaving all the string fields Nothing, which makes CrearPartes throw when
            ' it reads the NIF.
            For i = 0 To dtEmpresa.Columns.Count - 1
                If dtEmpresa(0)(i) Is DBNull.Value OrElse dtEmpresa(0)(i).ToString.Trim = "" Then
                    MessageBox.Show("En la tabla Empresa de su base de datos falta información para el campo " & dtEmpresa.Columns(i).ColumnName & ". No se puede crear factura electrónica sin él. Por favor, rellénelo antes de ningún otro proceso.", "Welnerio")
                    Exit Sub
                End If
            Next

            ' Positions follow the SELECT list: 0 name, 1 NIF, 2 postcode, 3 city, 4 street.
            strNombre = dtEmpresa(0)(0)
            strNIF = dtEmpresa(0)(1)
            strCP = dtEmpresa(0)(2)
            strCiudad = dtEmpresa(0)(3)
            strDomicilio = dtEmpresa(0)(4)
            ' Province is found by matching the company's city text with LIKE; when nothing
            ' matches, the text "Pendiente determinar" is used and written as the seller's
            ' province.
            sql = "select [prov-nom] from tablaprovincias t inner join ciudades c on t.[prov-emp] = c.empresa AND t.[prov-cod]= c.Provincia " &
                                                           "where t.[prov-emp] = @Empresa and c.[texto-ciudad] LIKE @Ciudad"
            cmd = New SqlClient.SqlCommand(sql, db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@Ciudad", SqlDbType.NVarChar).Value = strCiudad
            If cmd.ExecuteScalar Is Nothing OrElse cmd.ExecuteScalar Is DBNull.Value Then
                strProvincia = "Pendiente determinar"
            Else
                strProvincia = cmd.ExecuteScalar
            End If
        End Sub

        ''' <summary>
        ''' The setter discards its value, so these properties only report what the constructor
        ''' loaded; the public str fields can still be assigned directly.
        ''' </summary>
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

End Class
