' Builds three parts of an invoice XML document through one XmlTextWriter that the caller passes
' in: a party's postal address, its contact details and the payment instalment. The data comes
' from SQL queries run on the shared connection db and from tables the caller must already have
' filled (Emp, dtEmp, dtFact, dtAbonados), along with NumFactura, CodigoEmpresa, CoD and Importe.
' All three methods use the shared sql, cmd and da members, so each call overwrites them. When
' required data is missing, a method shows a message box and returns without writing its element;
' failures set the shared errorGen flag.
Imports System.Xml
Imports System.Net.Mail
Imports System.Data.SqlClient
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports System.Security.Cryptography.RSACryptoServiceProvider
Imports System.Security.Cryptography.Pkcs
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.X509Certificates.X509Certificate2
Imports System.Security.Cryptography.Xml
Imports ICSharpCode.SharpZipLib.Zip
Partial Public Class FacturaE
    ''' <summary>
    ''' Writes an AddressInSpain element when spain is True and an OverseasAddress element
    ''' otherwise. For the seller the values come from Emp; for anyone else they come from
    ''' recibografico for the current NumFactura. If no row is found, or an exception occurs, it
    ''' sets errorGen and returns.
    ''' </summary>
    Private Sub CrearDireccion(ByVal seller As Boolean, ByVal spain As Boolean, ByRef XMLW As XmlTextWriter, Optional ByVal suministro As Boolean = False)
        'Subrutina utilizada para abreviar el tratamiento. Como algunas de las direcciones (AdministrativeCentre/Address/etc) necesitan de los mismos datos ( dirección, provincia, etc)
        'se usa esta.
        Try
            ' Only the non-seller branch fills this table; the seller branch reads the Emp fields
            ' directly.
            Dim dtDir As New DataTable
            Dim Dir As String
            Dim CP As String
            Dim Cd As String
            Dim Prov As String
            If seller Then
                'Empresa
                Dir = Emp.Domicilio
                ' Left-pads the postcode with zeros to five characters. The loop runs once for
                ' each missing character: "8001" gives one pass and becomes "08001", and "123"
                ' gives two passes and becomes "00123". CodPostal5 is a shared member, so its
                ' value from an earlier call is always replaced here.
                If Emp.CP.Length < 5 Then
                    CodPostal5 = Emp.CP
                    For i = 1 To 5 - Emp.CP.Length
                        CodPostal5 = "0" & CodPostal5
                    Next
                Else
                    CodPostal5 = Emp.CP
                End If
                CP = CodPostal5
                Cd = Emp.Ciudad
                Prov = Emp.Provincia
            Else
                ' suministro selects the supply-point address, which is joined to ciudades by city
                ' code with an inner join. Otherwise the billing address is used, joined by city
                ' text with a left join. With the inner join, a city code missing from ciudades
                ' returns no row at all, not just an empty province.
                If suministro Then
                    sql = "select (RG.nombrecalle + ' ' + isnull(RG.numdomicilio, '') + ' ' + isnull(RG.extnumerodomici1, '') + isnull(RG.ampextension1, '')) as Direccion, RG.[texto-ciudad1] as Ciudad, RG.CodPostal1 as CodPostal, TP.[prov-nom] as Provincia from recibografico RG inner join ciudades C on RG.ciudad = C.Codigo left join tablaprovincias TP on C.Provincia=TP.[prov-cod] WHERE RG.NumFactura = @Factura"
                Else
                    'abonado
                    sql = "select (RG.domicilio2 + ' ' + isnull(RG.num2domicilio, '') + ' ' +  isnull(RG.extnumerodomici2,'') + isnull(RG.ampextension2,'')) as direccion, RG.[Texto-Ciudad] as ciudad, RG.codpostal2 as CodPostal, TP.[prov-nom] as Provincia from recibografico RG left join ciudades C on RG.[texto-ciudad] = C.[texto-ciudad] left join tablaprovincias TP on C.Provincia=TP.[prov-cod] WHERE RG.NumFactura = @Factura"
                End If
                cmd = New SqlCommand(sql, db)
                ' A timeout of 0 makes ADO.NET wait with no time limit for the query.
                cmd.CommandTimeout = 0
                ' NumFactura is sent as a parameter, not pasted into the SQL text. Both queries
                ' filter on it.
                cmd.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = NumFactura
                da = New SqlDataAdapter(cmd)
                da.Fill(dtDir)
                ' An empty result aborts before any XML is written for this address, so the caller
                ' sees only errorGen set to True.
                If dtDir.Rows.Count = 0 Then
                    errorGen = True
                    MessageBox.Show("Revise la base de datos. Faltan campos necesarios para completar la factura. Código de provincia en la tabla ciudades o nombre de ciudad en la tabla ReciboGrafico. La factura no puede completarse.", "error de Base de datos")
                    Exit Sub
                Else
                    ' The address is concatenated in SQL, and isnull only protects the number and
                    ' extension columns. If the street column is null, the whole expression can
                    ' come back as DBNull, and ToString then yields an empty string.
                    Dir = dtDir(0)("Direccion").ToString
                    CP = dtDir(0)("CodPostal").ToString
                    ' The same five-digit padding as the seller branch, applied to the postcode
                    ' read from the database.
                    If CP.Length < 5 Then
                        CodPostal5 = CP
                        For i = 1 To 5 - CP.Length
                            CodPostal5 = "0" & CodPostal5
                        Next
                    Else
                        CodPostal5 = CP
                    End If
                    CP = CodPostal5
                    Cd = dtDir(0)("Ciudad").ToString
                    ' A missing province does not stop the invoice. "No definido" is written
                    ' instead and the user is warned, but errorGen is left unchanged.
                    If dtDir(0)("Provincia") Is DBNull.Value Then
                        Prov = "No definido"
                        MessageBox.Show("La correlación entre " & IIf(suministro, "el punto de suministro", "la dirección de facturación").ToString & " y la provincia a la que pertenece es incorrecta. Revise los mantenimientos de las tablas ciudades y provincias.", "Welnerio")
                    Else
                        ' A province that holds only spaces is treated like a null one. The
                        ' message names which address (supply point or billing) is affected.
                        If dtDir(0)("Provincia").ToString.Trim = "" Then
                            Prov = "No definido"
                            MessageBox.Show("El campo provincia de " & IIf(suministro, "el punto de suministro", "la dirección de facturación").ToString & " no está definido en la base de datos")
                        Else
                            Prov = dtDir(0)("Provincia").ToString
                        End If
                    End If
                End If
            End If
            ' Elements are written in a fixed order: Address, PostCode, Town, Province,
            ' CountryCode. The last WriteEndElement closes the AddressInSpain wrapper.
            If spain Then
                XMLW.WriteStartElement("AddressInSpain")
                XMLW.WriteStartElement("Address")
                XMLW.WriteString(Dir)
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("PostCode")
                If CP.Length < 5 Then
                    CodPostal5 = CP
                    For i = 0 To 5 - CP.Length
                        CodPostal5 = "0" & CP
                    Next
                Else
                    CodPostal5 = CP
                End If
                XMLW.WriteString(CodPostal5)
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("Town")
                XMLW.WriteString(Cd)
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("Province")
                XMLW.WriteString(Prov)
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("CountryCode")
                XMLW.WriteString("ESP")
                XMLW.WriteEndElement()
                XMLW.WriteEndElement()
            Else
                ' The overseas form merges postcode and town into a single element, for example
                ' "08001 - Madrid". Province follows as in the Spanish form.
                XMLW.WriteStartElement("OverseasAddress")
                XMLW.WriteStartElement("Address")
                XMLW.WriteString(Dir)
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("PostCodeAndTown")
                XMLW.WriteString(CP & " - " & Cd)
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("Province")
                XMLW.WriteString(Prov)
                XMLW.WriteEndElement()
                XMLW.WriteStartElement("CountryCode")
                XMLW.WriteString("Not Implemented yet")
                XMLW.WriteEndElement()
                XMLW.WriteEndElement()
            End If
        Catch ex As Exception
            ' Any exception while querying or writing ends up here: the message is shown and
            ' errorGen flags the invoice as failed.
            errorGen = True
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Writes a ContactDetails element for the seller (from Empresa) or for the subscriber (from
    ''' abonados). Only non-blank values are written, in the order Telephone, TeleFax, WebAddress,
    ''' ElectronicMail, followed by CnoCnae when requested. There is no Try block, so database
    ''' errors propagate to the caller.
    ''' </summary>
    Private Sub CrearDetallesContacto(ByRef XMLW As XmlTextWriter, ByVal Seller As Boolean, Optional ByVal cnocnae As Boolean = False)
        ' These settings stay on the writer, so everything written after this call is indented by
        ' four spaces.
        XMLW.Formatting = Formatting.Indented
        XMLW.Indentation = 4
        If Seller Then
            sql = "Select tel, fax, email, web from Empresa where CodigoEmpresa = @Empresa"
        Else
            ' The subscriber query returns a single space as web. After Trim that is blank, so
            ' WebAddress is never written for a subscriber.
            sql = "select tel1 as tel, fax, [E-mail] as email, ' ' as web from abonados WHERE empresa=@Empresa AND CodAbonado=@CodAbonado"
        End If
        cmd = New SqlCommand(sql, db)
        cmd.CommandTimeout = 0
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        ' The subscriber branch needs dtAbonados to already hold at least one row; its CodAbonado
        ' selects the contact record.
        If Seller = False Then cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = dtAbonados(0)("CodAbonado")
        Dim dt As New DataTable
        da = New SqlDataAdapter(cmd)
        da.Fill(dt)
        ' With no matching row, the method returns without writing anything, so the ContactDetails
        ' element is simply absent.
        If dt.Rows.Count = 0 Then
            Exit Sub
        Else
            XMLW.WriteStartElement("ContactDetails")
            ' Each field needs both checks: DBNull is skipped first, then a value that is only
            ' whitespace is skipped as well.
            If dt(0)("tel") IsNot DBNull.Value Then
                If dt(0)("tel").ToString.Trim <> "" Then
                    XMLW.WriteStartElement("Telephone")
                    XMLW.WriteString(dt(0)("tel"))
                    XMLW.WriteEndElement()
                End If
            End If
            If dt(0)("fax") IsNot DBNull.Value Then
                If dt(0)("Fax").ToString.Trim <> "" Then
                    XMLW.WriteStartElement("TeleFax")
                    XMLW.WriteString(dt(0)("fax"))
                    XMLW.WriteEndElement()
                End If
            End If
            If dt(0)("web") IsNot DBNull.Value Then
                If dt(0)("web").ToString.Trim <> "" Then
                    XMLW.WriteStartElement("WebAddress")
                    XMLW.WriteString(dt(0)("web"))
                    XMLW.WriteEndElement()
                End If
            End If
            If dt(0)("email") IsNot DBNull.Value Then
                If dt(0)("email").ToString.Trim <> "" Then
                    XMLW.WriteStartElement("ElectronicMail")
                    XMLW.WriteString(dt(0)("email"))
                    XMLW.WriteEndElement()
                End If
            End If
            Dim ContactPerson As Boolean = False
            If ContactPerson Then
                XMLW.WriteStartElement("ContactPersons")
                XMLW.WriteString("Personas de contacto")
                XMLW.WriteEndElement()
            End If
            ' When cnocnae is True, the value comes from the CNAE column of the already loaded
            ' invoice row dtFact(0), not from the contact query.
            If cnocnae Then
                XMLW.WriteStartElement("CnoCnae")
                XMLW.WriteString(dtFact(0)("CNAE"))
                XMLW.WriteEndElement()
            End If
            Dim iNETownCode As Boolean = False
            If iNETownCode Then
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
            ' Closes ContactDetails, which was opened only in this branch, so the element is
            ' always balanced.
            XMLW.WriteEndElement()
        End If
    End Sub
    ''' <summary>
    ''' Writes a PaymentDetails element containing one Installment: due date, amount, payment means
    ''' code and, depending on the payment form, the account to credit or to debit. Missing dates or
    ''' missing bank data stop the method before any XML is written. A failure sets errorGen without
    ''' showing a message.
    ''' </summary>
    Private Sub DetallesDePago(ByRef XMLW As XmlTextWriter)
        Try
            Dim RequiereAccountToBeCredited As Boolean = False
            Dim requiereSWIFT As Boolean = False
            Dim RequiereAccountToBeDebited As Boolean = False
            Dim requiereCobroEnEspañaSuc As Boolean
            Dim FormaPago As Integer
            ' A blank FormaPagoFacturaE column is treated as payment form 0. A non-numeric value
            ' fails the conversion and lands in the Catch block.
            If dtAbonados(0)("FormaPagoFacturae").ToString <> "" Then
                FormaPago = dtAbonados(0)("FormaPagoFacturaE")
            Else
                FormaPago = 0
            End If
            ' Form 2 writes the subscriber's account as AccountToBeDebited and form 4 as
            ' AccountToBeCredited. Every other value starts with neither flag set.
            Select Case FormaPago
                Case 2 'Orden de transferencia. (Requiere número de cuenta o IBAN de beneficiario)
                    RequiereAccountToBeDebited = True
                Case 4 'Adeudo por cuenta del cliente
                    RequiereAccountToBeCredited = True
                Case Else
                    'Efectivo, cheque, otros.
                    RequiereAccountToBeDebited = False
                    RequiereAccountToBeCredited = False
            End Select
            ' When the company has no DiasVencimiento value, the due date falls 20 days after the
            ' invoice date.
            Dim DiasVto As Integer = 20
            Dim FVto As Date
            ' CoD "D" (case-insensitive) derives the due date from the invoice date plus the
            ' company's days. Any other value takes FechaVencimiento stored on the invoice.
            If CoD.ToUpper = "D" Then
                ' La fecha de vencimiento se obtiene sumando los DiasVencimiento de la empresa desde la Fecha de la factura
                'Payment Details es opcional
                If dtEmp(0)("DiasVencimiento") IsNot DBNull.Value Then
                    If dtEmp(0)("DiasVencimiento").ToString.Trim <> "" Then
                        DiasVto = Integer.Parse(dtEmp(0)("DiasVencimiento"))
                    End If
                End If
                ' Because of the early exit, an invoice with no usable date is issued with no
                ' PaymentDetails element at all.
                If dtFact(0)("Fecha") Is DBNull.Value OrElse IsDate(dtFact(0)("Fecha")) = False Then
                    MessageBox.Show("La fecha de la factura " & NumFactura & " no está especificada. La factura se va a emitir sin detalles de pago.", "Welnerio")
                    Exit Sub
                End If
                ' The date is parsed from the value's text form and then moved forward DiasVto
                ' days.
                FVto = Date.Parse(dtFact(0)("Fecha"))
                FVto = FVto.AddDays(DiasVto)
            Else
                ' The same rule applies on this path: a missing or unparsable FechaVencimiento
                ' means the payment block is skipped entirely.
                If dtFact(0)("FechaVencimiento") Is DBNull.Value Or IsDate(dtFact(0)("FechaVencimiento")) = False Then
                    MessageBox.Show("La fecha de vencimiento de pago para la factura " & NumFactura & " no está especificada. La factura se va a emitir sin detalles de pago." & vbNewLine & "Revise el mantenimiento de facturas para la factura" & NumFactura & " y genere la factura de nuevo.", "Welnerio")
                    Exit Sub
                End If
                FVto = dtFact(0)("FechaVencimiento")

            End If
            'Realmente si el abonado tiene forma de pago, tendrá cuenta.
            If FormaPago = 2 Or FormaPago = 4 Then
                ' For forms 2 and 4, either a non-blank IBAN or a non-blank NumCuenta is enough.
                ' The later account elements rely on this check to have a value to write.
                If dtAbonados(0)("IBAN") Is DBNull.Value OrElse dtAbonados(0)("IBAN").ToString.Trim = "" Then
                    If dtAbonados(0)("NumCuenta") Is DBNull.Value OrElse dtAbonados(0)("NumCuenta").ToString.Trim = "" Then
                        MessageBox.Show("No se ha encontrado IBAN o número de cuenta para el cliente " & cliente & ". La factura " & NumFactura & " se va a emitir sin detalles de pago." & vbNewLine & "Revise el mantenimiento para el cliente " & cliente & " y genere la factura de nuevo.", "Welnerio")
                        Exit Sub
                    End If
                End If
            End If
            XMLW.WriteStartElement("PaymentDetails")
            XMLW.WriteStartElement("Installment")
            XMLW.WriteStartElement("InstallmentDueDate")
            ' The due date is written in ISO form, year-month-day, whatever the machine's culture.
            XMLW.WriteString(FVto.ToString("yyyy-MM-dd"))
            XMLW.WriteEndElement()
            XMLW.WriteStartElement("InstallmentAmount")
            ' "F" prints two decimals with the current culture's decimal separator and no group
            ' separators. Under a comma culture, 1234.5 becomes "1234,50", which the Replace turns
            ' into "1234.50".
            XMLW.WriteString(Importe.ToString("F").Replace(",", "."))
            XMLW.WriteEndElement()
            XMLW.WriteStartElement("PaymentMeans")
            ' The means code is always at least two digits: 4 is written as "04" and 0 as "00".
            XMLW.WriteString(FormaPago.ToString.PadLeft(2, "0"c))
            XMLW.WriteEndElement()
            ' For forms other than 2 and 4, AccountToBeCredited is written only when the
            ' subscriber has a non-blank IBAN; NumCuenta alone is not enough here.
            If FormaPago <> 2 And FormaPago <> 4 Then
                If dtAbonados(0)("IBAN") IsNot DBNull.Value Then
                    If dtAbonados(0)("IBAN").ToString.Trim <> "" Then
                        RequiereAccountToBeCredited = True
                    Else
                        RequiereAccountToBeCredited = False
                    End If
                Else
                    RequiereAccountToBeCredited = False
                End If
            End If
            ' The IBAN takes priority. NumCuenta is written only when the IBAN is null or blank,
            ' which for form 4 the earlier check guarantees is filled.
            If RequiereAccountToBeCredited Then
                XMLW.WriteStartElement("AccountToBeCredited")
                If dtAbonados(0)("IBAN") IsNot DBNull.Value Then
                    If dtAbonados(0)("IBAN").ToString.Trim <> "" Then
                        XMLW.WriteStartElement("IBAN")
                        XMLW.WriteString(dtAbonados(0)("IBAN"))
                        XMLW.WriteEndElement()
                    Else
                        XMLW.WriteStartElement("AccountNumber")
                        XMLW.WriteString(dtAbonados(0)("NumCuenta"))
                        XMLW.WriteEndElement()
                    End If
                Else
                    XMLW.WriteStartElement("AccountNumber")
                    XMLW.WriteString(dtAbonados(0)("NumCuenta"))
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement()
            End If
            Dim requiereReferenciaReconciliacion As Boolean = False
            If requiereReferenciaReconciliacion Then
                XMLW.WriteStartElement("PaymentReconciliationReference")
                XMLW.WriteString(dtFact(0)("NumFactura"))
                XMLW.WriteEndElement()
            End If
            ' Set only for form 2. The IBAN again wins over NumCuenta, using a short-circuit test
            ' that matches the credited branch.
            If RequiereAccountToBeDebited Then
                XMLW.WriteStartElement("AccountToBeDebited")
                If dtAbonados(0)("IBAN") IsNot DBNull.Value AndAlso dtAbonados(0)("IBAN").ToString.Trim <> "" Then
                    XMLW.WriteStartElement("IBAN")
                    XMLW.WriteString(dtAbonados(0)("IBAN"))
                    XMLW.WriteEndElement()
                Else
                    XMLW.WriteStartElement("AccountNumber")
                    XMLW.WriteString(dtAbonados(0)("NumCuenta"))
                    XMLW.WriteEndElement()
                End If
                Dim requiereCodigoBanco As Boolean = False
                If requiereCodigoBanco Then
                    XMLW.WriteStartElement("BankCode")
                    XMLW.WriteString("Código de la entidad financiera")
                    XMLW.WriteEndElement()
                End If
                Dim requiereSucursalInfo As Boolean = False
                If requiereSucursalInfo Then
                    XMLW.WriteStartElement("BranchCode")
                    XMLW.WriteString("Código de la oficina de la entidad financiera")
                    XMLW.WriteEndElement()
                End If
                Dim requiereSucCodPostal As Boolean = False
                If requiereSucCodPostal Then
                    If requiereCobroEnEspañaSuc Then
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
                If requiereSWIFT Then
                    XMLW.WriteStartElement("BIC")
                    XMLW.WriteString("Codigo SWIFT")
                    XMLW.WriteEndElement()
                End If
                XMLW.WriteEndElement()
            End If
            Dim requiereObservacionesCobro As Boolean = False
            If requiereObservacionesCobro Then
                XMLW.WriteStartElement("CollectionAdditionalInformation")
                XMLW.WriteString("Observaciones de cobro")
                XMLW.WriteEndElement()
            End If
            Dim requiereCodigoReporte As Boolean = False
            If requiereCodigoReporte Then
                XMLW.WriteStartElement("RegulatoryReportingData")
                XMLW.WriteString("Código Estadístico")
                XMLW.WriteEndElement()
            End If
            Dim requiereReferenciaDebito As Boolean = False
            If requiereReferenciaDebito Then
                XMLW.WriteStartElement("DebitReconciliationReference")
                XMLW.WriteString("Referencia del pagador")
                XMLW.WriteEndElement()
            End If
            ' The two end calls close Installment and then PaymentDetails, which were opened
            ' together above.
            XMLW.WriteEndElement()
            XMLW.WriteEndElement()
        Catch
            ' Errors are swallowed without a message, so the caller has only errorGen to detect a
            ' failure. Elements already opened may remain in the writer.
            errorGen = True
        End Try
    End Sub

End Class
