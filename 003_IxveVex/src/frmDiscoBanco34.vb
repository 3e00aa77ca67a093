' Turns a payment remittance (remesa) of supplier receipts into a SEPA credit-transfer XML file
' and checks it against the pain.001.001.03 schema. Load reads the company row for the presenter
' code and debtor address, then fills a hidden grid with the company's remittances. The user picks
' a remittance by double-clicking the grid or by typing its code and pressing Enter; both paths
' copy its bank data into the display boxes and set the presenter code. Generating reloads the
' remittance's receipts and drops those with an unusable supplier IBAN. It then builds the norma34
' object tree, serializes it under FicherosSEPA and runs validarXML, whose schema events report
' back through the shared errorValidacion, filaError and textoError fields.
Imports System.IO
Imports System.Xml
Public Class frmDiscoBanco34

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Shared between validarXML and settings_ValidationEventHandler: the read loop resets and
    ''' updates them, the handler sets errorValidacion and shows textoError.
    ''' </summary>
    Public errorValidacion As Boolean
    Public filaError As Integer
    Public textoError As String

    Private dtRemesas, dtAux As DataTable
    Private iRemesa As Int32
    Private Idioma As String
    ''' <summary>
    ''' Built at load from domicilio, codpostal and ciudad joined by spaces, and stays Nothing when
    ''' no company row is found.
    ''' </summary>
    Dim DireccionEmpresa As String
    ''' <summary>
    ''' Company NormaSEPA and NormaSepaAbono values; whenever the abono code is non-empty it wins as
    ''' presenter code.
    ''' </summary>
    Dim ParteInciadora As String
    Dim Mandatario As String
    Dim ParteIniciadoraAbono As String

    Private Sub Salir_Click(sender As System.Object, e As System.EventArgs) Handles Salir.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub


#End Region

    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' A failing statement jumps to L0, shows its message, and Resume Next continues with the
        ' following statement, so a failed company query still lets the remittance list load.
        On Error GoTo L0
        dtRemesas = New DataTable
        dtAux = New DataTable

        Dim DtEmpresa As New DataTable
        Dim sqlEmp As String = "Select * from empresa where codigoempresa=" & CodigoEmpresa & ""
        Dim cmdEmpresa As New SqlClient.SqlCommand(sqlEmp, db)
        Dim daximpresa As New SqlClient.SqlDataAdapter(cmdEmpresa)

        daximpresa.Fill(DtEmpresa)
        If DtEmpresa.Rows.Count > 0 Then
            NombreEmpresa = DtEmpresa.Rows(0).Item("NombreEmpresa").ToString
            ParteInciadora = DtEmpresa.Rows(0).Item("NormaSEPA").ToString.Trim
            Mandatario = DtEmpresa.Rows(0).Item("MandatarioSepa").ToString()
            ParteIniciadoraAbono = DtEmpresa.Rows(0).Item("NormaSepaAbono").ToString.Trim
        End If

        ' With no company row, Idioma falls back to "E" and the presenter code box and
        ' DireccionEmpresa are left untouched.
        If DtEmpresa.Rows.Count = 0 Then
            Idioma = "E"
        Else
            ' AndAlso tests DBNull first, so the comparison with "" never receives a DBNull.
            If DtEmpresa.Rows(0).Item("idioma") IsNot DBNull.Value AndAlso DtEmpresa.Rows(0).Item("idioma") <> "" Then
                Idioma = DtEmpresa.Rows(0).Item("idioma")
            Else
                Idioma = "E"
            End If

            ' Presenter code prefers the abono code and falls back to the general SEPA code when
            ' the abono code is empty.
            txtCodigoPresentador.Text = IIf(ParteIniciadoraAbono <> "", ParteIniciadoraAbono, ParteInciadora)

            ' Null parts are skipped: domicilio D, codpostal P and ciudad C give "D P C"; a null
            ' domicilio with the other two present gives " P C" with a leading space.
            If DtEmpresa.Rows(0).Item("domicilio") IsNot DBNull.Value Then DireccionEmpresa = DtEmpresa.Rows(0).Item("domicilio")
            If DtEmpresa.Rows(0).Item("codpostal") IsNot DBNull.Value Then DireccionEmpresa = DireccionEmpresa & " " & DtEmpresa.Rows(0).Item("codpostal")
            If DtEmpresa.Rows(0).Item("ciudad") IsNot DBNull.Value Then DireccionEmpresa = DireccionEmpresa & " " & DtEmpresa.Rows(0).Item("ciudad")

        End If
        DtEmpresa = Nothing

        ' The left join keeps remittances with no matching bank branch row, and descending order
        ' puts the newest remittance code first in the grid.
        Dim str As String = "SELECT * " & _
                           " FROM RemesaPagos" & _
                           " left join agenciasbancpropias on REMESAPAGOS.CODIGO_EMPRESA = agenciasbancpropias.empresa" & _
                           " and REMESAPAGOS.CODIGO_BANCO_REMESADO = agenciasbancpropias.[ent-ban]" & _
                           " and REMESAPAGOS.CODIGO_SUCURSAL_REMESADO = agenciasbancpropias.agencia " & _
                           " WHERE Codigo_empresa = " & CodigoEmpresa & " order by Codigo_Remesa desc"
        Dim cmd As New SqlClient.SqlCommand(str, db)
        Dim dat As New SqlClient.SqlDataAdapter(cmd)
        dtRemesas = New DataTable
        dat.Fill(dtRemesas)
        GridRemesas.SetDataBinding(dtRemesas, "", True)

        If dtRemesas.Rows.Count <> 0 Then iRemesa = 0

        ' Both boxes start at today's date as dd/MM/yy; dtpFechaCargo.Text later becomes the
        ' requested execution date in the file.
        txtFechaConfeccionSoporte.Text = Format(Now, "dd/MM/yy")
        dtpFechaCargo.Text = Format(DateTime.Parse(Now), "dd/MM/yy")
        txtNombrePresentador.Text = NombreEmpresa
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Sub

#Region "Generación de Ficheros"

    Private Sub btnGenerarFichero_Click(sender As Object, e As EventArgs) Handles btnGenerarFichero.Click
        Try
            If txtRemesa.Text.Trim = "" Then
                MessageBox.Show("Debe seleccionar una remesa", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            ' Logs process 25 with the remittance code as the document value before anything is
            ' generated.
            ProceLog(25, txtRemesa.Text, 0, 0, 0)

            ' Receipts of the chosen remittance with supplier data from a left join; the BIC comes
            ' from TablaBan2 matched on the first four characters of the supplier account. The
            ' ORDER BY fixes the order of transactions in the file.
            Dim sql As String = "SELECT RECIBOPAGOS.NUMERO_RECIBO,RECIBOPAGOS.CODIGO_EMPRESA, RECIBOPAGOS.CODIGO_PROVEEDOR as CodigoProveedor, " & _
                                     "TABLAPROVEEDORES.[pro-cif],  IsNull(tablaproveedores.[pro-cod],0), tablaproveedores.[pro-nom] as NombreProveedor, " & _
                                     " TablaProveedores.[Pro-BancoProveedor], TablaProveedores.[pro-sucursal], tablaproveedores.[pro-CuentaProveedor], " & _
                                     "TablaProveedores.IBANCUENTAPROVEEDOR,  TablaBan2.codigoBIC, RECIBOPAGOS.CODIGO_REMESA, RECIBOPAGOS.SITUACION_EFECTO, " & _
                                     "round(RECIBOPAGOS.IMPORTE,2) as Importe,  RECIBOPAGOS.CODIGO_FACTURA, RECIBOPAGOS.[FECHA_FACTURA], " & _
                                     "RECIBOPAGOS.[CLAVE_OFICIAL_BANCARIA],  ReciboPagos.Fecha_Vencimiento, RECIBOPAGOS.CIF " & _
                                     " FROM (RECIBOPAGOS LEFT JOIN TablaProveedores ON RECIBOPAGOS.CODIGO_PROVEEDOR = TablaProveedores.[pro-cod] " & _
                                     " AND RECIBOPAGOS.CODIGO_EMPRESA = TablaProveedores.[pro-emp]) " & _
                                     " left join TablaBan2 on TablaBan2.[ban2-emp]= RECIBOPAGOS.Codigo_Empresa and TablaBan2.[ban2-ent] = left(TablaProveedores.[Pro-CuentaProveedor],4) " & _
                                     " Where(RECIBOPAGOS.CODIGO_EMPRESA = " & CodigoEmpresa & " And RECIBOPAGOS.CODIGO_REMESA = " & Val(txtRemesa.Text) & ") " & _
                                     " ORDER BY TablaProveedores.[Pro-BancoProveedor], TablaProveedores.[pro-sucursal], " & _
                                     " TablaProveedores.[pro-CuentaProveedor]"
            Dim cmd As New SqlClient.SqlCommand(sql, db)
            Dim adp As New SqlClient.SqlDataAdapter(cmd)
            Dim dt As New DataTable
            adp.Fill(dt)

            ' An empty remittance stops here before any file is written.
            If dt.Rows.Count = 0 Then
                MessageBox.Show("Error inesperado: No hay recibos para la remesa seleccionada", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                dt = Nothing
                Exit Sub
            End If

            ' Loops over a copy because removing from dt while enumerating dt.Rows would break the
            ' loop. conta is the current row's position inside dt and only advances for kept rows:
            ' with A valid, B short and C valid, A moves conta to 1, B removes dt index 1, and C
            ' moves conta to 2.
            Dim dtAux As DataTable = dt.Copy()
            Dim conta As Integer = 0
            For Each fila In dtAux.Rows
                ' Count on a string counts its characters. A null IBAN reads as "" and gets the
                ' not-found message, while anything shorter than 24 characters (the length of a
                ' Spanish IBAN) gets the incorrect message. Both kinds are dropped, so the file
                ' goes out without those receipts.
                If fila("IBANCUENTAPROVEEDOR").ToString().Count < 24 Then
                    If fila("IBANCUENTAPROVEEDOR").ToString().Count = 0 Then
                        MessageBox.Show("No se ha encontrado el código IBAN." & vbCrLf & _
                                    "Nº recibo: " & fila("NUMERO_RECIBO") & " - Proveedor: " & fila("CodigoProveedor").ToString, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        dt.Rows.RemoveAt(conta)
                    Else
                        MessageBox.Show("Se ha detectado un código IBAN incorrecto." & vbCrLf & _
                        "Nº recibo: " & fila("NUMERO_RECIBO") & " - Proveedor: " & fila("CodigoProveedor").ToString, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        dt.Rows.RemoveAt(conta)
                    End If
                Else
                    conta = conta + 1
                End If
            Next

            ' Every receipt was dropped, so no file is written.
            If dt.Rows.Count = 0 Then
                MessageBox.Show("No se ha generado el fichero por incidencias con el código IBAN", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            ' The remittance's row from the load query supplies the debtor IBAN and BIC; if the
            ' text box code matches no row, filasB(0) throws and the Catch shows the message.
            Dim filasB() As DataRow = dtRemesas.Select("CODIGO_REMESA = " & txtRemesa.Text & "")

            If filasB(0)("IBANCuentaPrincipal").ToString.Count < 24 Then
                MessageBox.Show("El IBAN asociado a la empresa no es correcto", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                dt = Nothing
                Exit Sub
            End If

            ' A BIC is accepted only with 8 or 11 characters; any other length stops generation.
            If filasB(0)("BIC").ToString.Count <> 8 And filasB(0)("BIC").ToString.Count <> 11 Then
                MessageBox.Show("El BIC asociado a la empresa no es correcto", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                dt = Nothing
                Exit Sub
            End If

            ' Root of the credit-transfer initiation: one group header and a single payment
            ' information block holding every transaction.
            Dim xmlSdd As New IxveVex.norma34.CstmrCdtTrfInitn

            xmlSdd.GrpHdr = New IxveVex.norma34.GroupHeader32
            ' MsgId is the remesa code, a dash and the current time plus ddMMyy. HH is the 24-hour
            ' clock, so remesa 57 at 15:04:09 gives "57-150409" followed by the date.
            xmlSdd.GrpHdr.MsgId = dt.Rows(0)("CODIGO_REMESA").ToString & "-" & Now.ToString("HHmmssddMMyy")
            xmlSdd.GrpHdr.CreDtTm = FormatDateTime(Now, DateFormat.GeneralDate)
            ' Count and sum are both taken from the filtered rows, so the header and the payment
            ' block carry the same figures.
            xmlSdd.GrpHdr.NbOfTxs = dt.Rows.Count
            ' IMPORTE is already rounded to two decimals by the query. Format "F" gives a
            ' fixed-point string, so 1234.5 becomes "1234.50" under a culture with two default
            ' decimals and a dot separator.
            Dim sum = dt.Compute("SUM(IMPORTE)", "")
            ' XmlSerializer writes CtrlSum only when its Specified flag is True.
            xmlSdd.GrpHdr.CtrlSumSpecified = True
            xmlSdd.GrpHdr.CtrlSum = Format(sum, "F")
            xmlSdd.GrpHdr.InitgPty = New IxveVex.norma34.PartyIdentification32
            xmlSdd.GrpHdr.InitgPty.Nm = QuitarNoValido(NombreEmpresa)
            xmlSdd.GrpHdr.InitgPty.Id = New IxveVex.norma34.Party6Choice
            Dim org As New IxveVex.norma34.OrganisationIdentification4

            ' The initiating party is identified by one Othr entry holding whatever the presenter
            ' code box contains at generation time.
            Dim orga(0) As IxveVex.norma34.GenericOrganisationIdentification1
            orga(0) = New IxveVex.norma34.GenericOrganisationIdentification1
            orga(0).Id = txtCodigoPresentador.Text
            org.Othr = orga
            xmlSdd.GrpHdr.InitgPty.Id.Item = org


            ' The payment block is identified by the remittance code and uses the transfer method.
            Dim pmtinfo(0) As IxveVex.norma34.PaymentInstructionInformation3
            pmtinfo(0) = New IxveVex.norma34.PaymentInstructionInformation3
            pmtinfo(0).PmtInfId = dt.Rows(0)("CODIGO_REMESA").ToString
            pmtinfo(0).PmtMtd = IxveVex.norma34.PaymentMethod3Code.TRF
            pmtinfo(0).BtchBookg = False 'Indic si solo genera un apunte para todos los movimientos (true) o un aputne por cada movimiento (cargo)
            pmtinfo(0).NbOfTxs = dt.Rows.Count
            pmtinfo(0).CtrlSumSpecified = True
            pmtinfo(0).CtrlSum = Format(sum, "F")
            Dim rVT As New norma34.PaymentTypeInformation19
            Dim rSL As New norma34.ServiceLevel8Choice
            ' Service level is given as the code SEPA.
            rSL.ItemElementName = norma34.ItemChoiceType4.Cd
            rSL.Item = "SEPA"
            rVT.SvcLvl = rSL
            pmtinfo(0).PmtTpInf = rVT
            pmtinfo(0).ReqdExctnDt = dtpFechaCargo.Text

            pmtinfo(0).Dbtr = New norma34.PartyIdentification32
            pmtinfo(0).Dbtr.Nm = QuitarNoValido(NombreEmpresa)
            pmtinfo(0).Dbtr.PstlAdr = New norma34.PostalAddress6
            ' Debtor country is fixed to ES whatever the company address says.
            pmtinfo(0).Dbtr.PstlAdr.Ctry = "ES"

            ' The cleaned company address is cut to 70 characters and assigned only when something
            ' remains; otherwise AdrLine stays unset.
            Dim direc(0) As String
            direc(0) = QuitarNoValido(DireccionEmpresa)
            If direc(0).Length > 70 Then direc(0) = direc(0).Substring(0, 70)
            If direc(0).Length > 0 Then
                direc(0) = direc(0)
                pmtinfo(0).Dbtr.PstlAdr.AdrLine = direc
            End If

            ' Debtor account and agent come from the remittance row whose IBAN and BIC lengths
            ' were checked above.
            pmtinfo(0).DbtrAcct = New IxveVex.norma34.CashAccount16
            pmtinfo(0).DbtrAcct.Id = New IxveVex.norma34.AccountIdentification4Choice
            pmtinfo(0).DbtrAcct.Id.Item = filasB(0)("IBANCuentaPrincipal").ToString
            pmtinfo(0).DbtrAgt = New IxveVex.norma34.BranchAndFinancialInstitutionIdentification4
            pmtinfo(0).DbtrAgt.FinInstnId = New IxveVex.norma34.FinancialInstitutionIdentification7
            pmtinfo(0).DbtrAgt.FinInstnId.BIC = filasB(0)("BIC").ToString

            Dim listCredit(dt.Rows.Count) As IxveVex.norma34.CreditTransferTransactionInformation10
            Dim contai As Integer = 0
            ' contai walks the array in step with the filtered rows, one transaction per receipt.
            For Each Fla As DataRow In dt.Rows

                listCredit(contai) = New IxveVex.norma34.CreditTransferTransactionInformation10
                listCredit(contai).PmtId = New IxveVex.norma34.PaymentIdentification1
                ' The invoice code serves as the end-to-end reference and also appears in the
                ' remittance text below.
                listCredit(contai).PmtId.EndToEndId = Fla("CODIGO_FACTURA").ToString
                listCredit(contai).Amt = New IxveVex.norma34.AmountType3Choice
                Dim actireq As New IxveVex.norma34.ActiveOrHistoricCurrencyAndAmount
                actireq.Ccy = "EUR"
                actireq.Value = Format(Fla("IMPORTE"), "F")
                listCredit(contai).Amt.Item = actireq
                ' SLEV charge bearer on every transaction.
                listCredit(contai).ChrgBr = IxveVex.norma34.ChargeBearerType1Code.SLEV
                listCredit(contai).CdtrAgt = New IxveVex.norma34.BranchAndFinancialInstitutionIdentification4
                listCredit(contai).CdtrAgt.FinInstnId = New IxveVex.norma34.FinancialInstitutionIdentification7
                ' An empty codigoBIC, from no TablaBan2 match or a null value, leaves the creditor
                ' BIC as Nothing instead of an empty string.
                If Fla("CodigoBIC").ToString <> "" Then
                    listCredit(contai).CdtrAgt.FinInstnId.BIC = Fla("CodigoBIC").ToString
                Else
                    listCredit(contai).CdtrAgt.FinInstnId.BIC = Nothing
                End If

                listCredit(contai).Cdtr = New IxveVex.norma34.PartyIdentification32
                listCredit(contai).Cdtr.Nm = QuitarNoValido(Fla("NombreProveedor").ToString)
                listCredit(contai).CdtrAcct = New IxveVex.norma34.CashAccount16
                listCredit(contai).CdtrAcct.Id = New IxveVex.norma34.AccountIdentification4Choice
                listCredit(contai).CdtrAcct.Id.Item = Fla("IBANCUENTAPROVEEDOR").ToString
                listCredit(contai).RmtInf = New IxveVex.norma34.RemittanceInformation5
                Dim miConcepto(0) As String
                ' The unstructured concept depends on CoD. "G" gives the gas text. "C" uses
                ' textoremesaxml() when it returns text, calling it twice. Any other value gets
                ' the electricity text. Each is followed by " numero " and the invoice code.
                If CoD = "G" Then
                    miConcepto(0) = "Factura Gas numero " & Fla("CODIGO_FACTURA").ToString
                Else
                    If CoD = "C" Then
                        If textoremesaxml() <> "" Then
                            miConcepto(0) = textoremesaxml() & " numero " & Fla("CODIGO_FACTURA").ToString
                        Else
                            miConcepto(0) = "Factura Energia Electrica numero " & Fla("CODIGO_FACTURA").ToString
                        End If
                    Else
                        miConcepto(0) = "Factura Energia Electrica numero " & Fla("CODIGO_FACTURA").ToString
                    End If

                End If
                listCredit(contai).RmtInf.Ustrd = miConcepto

                contai = contai + 1
            Next

            pmtinfo(0).CdtTrfTxInf = listCredit

            xmlSdd.PmtInf = pmtinfo

            Dim doc As New IxveVex.norma34.Document
            doc.CstmrCdtTrfInitn = xmlSdd

            ' The name combines the remittance code and today's ddMMyyyy, so generating the same
            ' remittance twice on one day overwrites the earlier file.
            Dim rut As String = AppPath(True) & "FicherosSEPA\Abono_" & txtRemesa.Text & "-" & Format(Now, "ddMMyyyy") & ".xml"
            Dim objStreamWriter As New StreamWriter(rut)
            Dim x As New System.Xml.Serialization.XmlSerializer(doc.GetType)
            x.Serialize(objStreamWriter, doc)
            ' The writer is closed before validation so the file is complete when validarXML
            ' reopens it.
            objStreamWriter.Close()

            ' On a failed validation the file stays on disk and the status box is not changed.
            Dim validadoxml As Boolean = validarXML(rut)

            If validadoxml = False Then
                Exit Sub
            End If

            ' The new status is only shown on screen; nothing here stores it.
            txtSituacion.Text = "DISCO CREADO"
            MessageBox.Show("Fichero creado correctamente." & vbCrLf & "Ruta: " & rut & "", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the written file against pain.001.001.03.xsd. Returns False at the first reported
    ''' error or warning, and also on any read or parse exception, after showing its message. filaError
    ''' counts nodes read, not text lines. textoError keeps the last node value for the message.
    ''' </summary>
    Private Function validarXML(fichero As String) As Boolean
        'Asegurarse de que comienza sin errores
        errorValidacion = False
        filaError = 1
        textoError = ""

        Dim settings As New System.Xml.XmlReaderSettings()
        ' Path.Combine with a single element returns that path unchanged.
        Dim schemaPath As String = IO.Path.Combine(New String() {AppPath(True) & "FicherosXSD\pain.001.001.03.xsd"})
        ' The schema reader is only needed while Add loads the schema, so Using closes it right
        ' after.
        Using schemaReader As XmlReader = XmlReader.Create(schemaPath)
            settings.Schemas.Add(Nothing, schemaReader)
        End Using
        settings.ValidationType = System.Xml.ValidationType.Schema
        ' With warnings reported, a warning also triggers the handler and ends the read like an
        ' error.
        settings.ValidationFlags = Xml.Schema.XmlSchemaValidationFlags.ReportValidationWarnings
        ' Settings are created on every call, so the handler is attached once per validation.
        AddHandler settings.ValidationEventHandler, AddressOf settings_ValidationEventHandler
        ' Skipped whitespace and comments are not counted in filaError.
        settings.IgnoreWhitespace = True
        settings.IgnoreComments = True

        Try
            Dim file As String = IO.Path.Combine(New String() {fichero})

            Using reader As XmlReader = XmlReader.Create(file, settings)
                Do While reader.Read()
                    ' The handler runs inside reader.Read(), so the flag it sets is seen here at
                    ' the start of the following pass.
                    If errorValidacion Then
                        Return False
                    End If
                    filaError += 1
                    ' Stored after each Read, so when the handler fires inside the next Read,
                    ' textoError holds the value of the node read just before.
                    textoError = reader.Value
                Loop
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        End Try

        Return True
    End Function

    Public Sub settings_ValidationEventHandler(sender As Object, e As Xml.Schema.ValidationEventArgs)
        errorValidacion = True
        Dim xe As System.Xml.Schema.XmlSchemaValidationException = e.Exception
        Dim detalle As String = e.Message
        ' Uses the inner exception's message when there is one, otherwise the event's own message.
        If xe IsNot Nothing AndAlso xe.InnerException IsNot Nothing Then detalle = xe.InnerException.Message

        ' sender is late-bound, and its Name supplies the tag shown to the user.
        MessageBox.Show("Hubo una incidencia en la generación del fichero, cerca de la etiqueta " & sender.Name & "." & vbCrLf & vbCrLf & detalle & vbCrLf & vbCrLf & "Valor: " & textoError, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
    End Sub


#End Region

#Region "Grids Maestros"

    Private Sub GridRemesas_DoubleClick(sender As System.Object, e As System.EventArgs) Handles GridRemesas.DoubleClick
        Try
            ' With no remittances loaded there is nothing to select, so the grid is just hidden.
            If dtRemesas.Rows.Count = 0 Then
                GridRemesas.Visible = False
                Exit Sub
            End If
            ' The first column of the grid's current row holds the remittance code used as the
            ' filter.
            Dim filas() As DataRow = dtRemesas.Select("CODIGO_REMESA = " & GridRemesas.Columns(0).Text & "")
            If filas.Count > 0 Then
                ' Precedence here differs from Load: company abono code first, then the remittance
                ' row's NormaSEPA, then the company's general SEPA code.
                If ParteIniciadoraAbono <> "" Then
                    txtCodigoPresentador.Text = ParteIniciadoraAbono
                Else
                    If Trim(filas(0)("NormaSEPA").ToString) <> "" Then
                        txtCodigoPresentador.Text = filas(0)("NormaSEPA").ToString
                    Else
                        txtCodigoPresentador.Text = ParteInciadora
                    End If
                End If

                txtRemesa.Text = filas(0)("CODIGO_REMESA").ToString
                txtSituacion.Text = filas(0)("SITUACION_REMESADO").ToString
                ' Both amount boxes show the remittance's IMPORTE with two decimals and a euro
                ' sign.
                txtImporte.Text = FormatNumber(filas(0)("IMPORTE").ToString, 2) & "€"
                txtEntidad.Text = filas(0)("CODIGO_BANCO_REMESADO").ToString
                txtNombreEntidad.Text = filas(0)("nom-ent").ToString
                txtOficina.Text = filas(0)("CODIGO_SUCURSAL_REMESADO").ToString
                txtNombreOficina.Text = filas(0)("nom-agen").ToString
                txtIBAN.Text = filas(0)("IBANCuentaPrincipal").ToString
                txtBIC.Text = filas(0)("BIC").ToString
                txtIMPRecibos.Text = FormatNumber(filas(0)("IMPORTE").ToString, 2) & "€"

                ' The receipt count is read live from ReciboPagos instead of taken from the
                ' remittance row.
                Dim cmd As New SqlClient.SqlCommand("SELECT count(*) FROM ReciboPagos WHERE Codigo_Empresa = " & CodigoEmpresa & " and Codigo_remesa = " & filas(0)("CODIGO_REMESA").ToString & "", db)
                Dim dat As New SqlClient.SqlDataAdapter(cmd)
                Dim DtAux As New DataTable
                dat.Fill(DtAux)
                If DtAux.Rows.Count > 0 Then
                    txtNRecibos.Text = DtAux.Rows(0).Item(0).ToString
                Else
                    txtNRecibos.Text = 0
                End If
            End If
            GridRemesas.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Toggles the remittance grid between shown and hidden.
    ''' </summary>
    Private Sub btnBuscar_Click(sender As Object, e As EventArgs) Handles btnBuscar.Click
        If GridRemesas.Visible = True Then
            GridRemesas.Visible = False
        Else
            GridRemesas.Visible = True
        End If
    End Sub

    Private Sub txtRemesa_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtRemesa.KeyPress
        ' The key character's code is compared with Keys.Enter, whose value is 13, the carriage
        ' return produced by Enter.
        If Asc(e.KeyChar) = Keys.Enter Then
            If txtRemesa.Text = "" Then
                GridRemesas.Visible = True
                Exit Sub
            End If
            ' Starts as an empty array, so an expression the filter rejects falls into the
            ' unknown-code branch.
            Dim filas() As DataRow = New DataRow() {}
            Try
                filas = dtRemesas.Select("CODIGO_REMESA = " & txtRemesa.Text & "")
            Catch ex As System.Data.InvalidExpressionException
                ' Text that is not a valid code is treated as an unknown code.
            End Try
            ' Fills the same boxes as the grid double-click, but leaves txtRemesa as typed.
            If filas.Count > 0 Then
                If ParteIniciadoraAbono <> "" Then
                    txtCodigoPresentador.Text = ParteIniciadoraAbono
                Else
                    If Trim(filas(0)("NormaSEPA").ToString) <> "" Then
                        txtCodigoPresentador.Text = filas(0)("NormaSEPA").ToString
                    Else
                        txtCodigoPresentador.Text = ParteInciadora
                    End If
                End If

                txtSituacion.Text = filas(0)("SITUACION_REMESADO").ToString
                txtImporte.Text = FormatNumber(filas(0)("IMPORTE").ToString, 2) & "€"
                txtEntidad.Text = filas(0)("CODIGO_BANCO_REMESADO").ToString
                txtNombreEntidad.Text = filas(0)("nom-ent").ToString
                txtOficina.Text = filas(0)("CODIGO_SUCURSAL_REMESADO").ToString
                txtNombreOficina.Text = filas(0)("nom-agen").ToString
                txtIBAN.Text = filas(0)("IBANCuentaPrincipal").ToString
                txtBIC.Text = filas(0)("BIC").ToString
                txtIMPRecibos.Text = FormatNumber(filas(0)("IMPORTE").ToString, 2) & "€"

                Dim cmd As New SqlClient.SqlCommand("SELECT count(*) FROM ReciboPagos WHERE Codigo_Empresa = " & CodigoEmpresa & " and Codigo_remesa = " & filas(0)("CODIGO_REMESA").ToString & "", db)
                Dim dat As New SqlClient.SqlDataAdapter(cmd)
                Dim DtAux As New DataTable
                dat.Fill(DtAux)
                If DtAux.Rows.Count > 0 Then
                    txtNRecibos.Text = DtAux.Rows(0).Item(0).ToString
                Else
                    txtNRecibos.Text = 0
                End If
            Else
                ' An unknown code clears the box and opens the grid for picking.
                txtRemesa.Text = ""
                GridRemesas.Visible = True
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Writes one LOGSISTEMA row for a process number, with an optional document, customer and old
    ''' and new values.
    ''' </summary>
    Sub ProceLog(numProceso As Integer, Optional doc As String = "0", Optional Cli As Long = 0, Optional ant As Double = 0, Optional nue As Double = 0)
        ' Any failing statement is skipped through Resume Next, so logging errors never reach the
        ' caller.
        On Error GoTo FINM
        'Tipos Log : T-Salir, L-Logear, S-Salir
        Dim STR As String = "INSERT INTO LOGSISTEMA VALUES (" & Trim(CodigoEmpresa) & "," & Trim(CodigoUsuario) & ",'" & Format(Now, "dd/MM/yyyy") & "'," & Format(Now, "HHmmss") & "," & numProceso & ",'P',@doc," & Replace(ant, ",", ".") & "," & Replace(nue, ",", ".") & "," & Cli & ")"
        Dim cm As New SqlClient.SqlCommand(STR, db)
        cm.Parameters.AddWithValue("@doc", doc)
        cm.ExecuteNonQuery()
        Exit Sub
FINM:
        Resume Next
    End Sub

End Class
