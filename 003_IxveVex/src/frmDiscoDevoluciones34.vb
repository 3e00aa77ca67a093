''' <summary>
''' Lets the user pick one of the company's negative-amount remittances and writes its receipts as a
''' SEPA credit-transfer XML file, which is checked against the pain.001.001.03 schema before the
''' remittance is marked 'DISCO CREADO'. On load the form reads the company row and fills dtRemesas
''' with the remittance list. A remittance is chosen by double-clicking the grid or by typing its
''' code and pressing Enter, and the detail boxes are then filled from that table.
''' btnGenerarFichero_Click needs a chosen code: it queries the receipts, drops those with short
''' IBANs, builds the norma34 object graph, serializes it and calls validarXML. validarXML and
''' settings_ValidationEventHandler share the public errorValidacion, filaError and textoError
''' fields: the handler sets them and the reader loop checks them.
''' </summary>
Public Class frmDiscoDevoluciones34

    ''' <summary>
    ''' Set by settings_ValidationEventHandler when the schema reports a problem; validarXML resets
    ''' it to False before each run and stops reading as soon as it turns True.
    ''' </summary>
    Public errorValidacion As Boolean
    ''' <summary>
    ''' Starts at 1 in validarXML and grows by one for each node read without a validation error.
    ''' </summary>
    Public filaError As Integer
    ''' <summary>
    ''' Value of the node read just before the current one; the validation handler appends it to its
    ''' message after 'Valor:'.
    ''' </summary>
    Public textoError As String


    ''' <summary>
    ''' Remittances loaded on form load; both selection handlers and the generator look the chosen
    ''' code up here, so it must carry the IBANCuentaPrincipal, BIC, nom-ent and nom-agen columns
    ''' from the bank-agency join.
    ''' </summary>
    Private dtRemesas As DataTable
    Private dtAux As DataTable
    Private iRemesa As Integer
    Private Idioma As String
    ''' <summary>
    ''' Company street, postcode and city joined with single spaces; it becomes the debtor address
    ''' line in the XML.
    ''' </summary>
    Private DireccionEmpresa As String
    ''' <summary>
    ''' ParteInciadora is the fallback and ParteIniciadoraAbono the preferred source for the
    ''' presenter code in txtCodigoPresentador; the Abono value wins when it is not blank after
    ''' trimming.
    ''' </summary>
    Private ParteInciadora As String
    Private ParteIniciadoraAbono As String


    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Any error during load jumps to bbb, which shows it and resumes at the statement after
        ' the one that failed, so the form still opens with whatever did load.
        On Error GoTo bbb

        dtRemesas = New DataTable
        dtAux = New DataTable

        Dim dtDatosEmpresa As New DataTable
        Dim sqlAux As String
        ' The company code is concatenated into the SQL text, and only the first returned row is
        ' read.
        sqlAux = "Select * from empresa where codigoempresa=" & CodigoEmpresa & ""

        Dim cmdEmpresa As SqlClient.SqlCommand = New SqlClient.SqlCommand(sqlAux, db)
        Dim daEmpresas As New SqlClient.SqlDataAdapter(cmdEmpresa)
        daEmpresas.Fill(dtDatosEmpresa)
        ' With no company row only Idioma gets a value; this method then sets no name, presenter
        ' code or address.
        If dtDatosEmpresa.Rows.Count = 0 Then        'Control por datos de la Empresa 
            Idioma = "E"
        Else
            NombreEmpresa = dtDatosEmpresa.Rows(0)("NombreEmpresa").ToString
            ParteInciadora = dtDatosEmpresa.Rows(0)("NormaSEPA").ToString
            ParteIniciadoraAbono = dtDatosEmpresa.Rows(0)("NormaSepaAbono").ToString.Trim
            ' A null or empty language falls back to 'E'.
            If Not dtDatosEmpresa.Rows(0)("idioma") Is DBNull.Value AndAlso dtDatosEmpresa.Rows(0)("idioma") <> "" Then
                Idioma = dtDatosEmpresa.Rows(0)("idioma")
            Else
                Idioma = "E"
            End If

            ' IIf evaluates both arms; the Abono norm is used when it is non-blank, otherwise the
            ' general SEPA norm.
            txtCodigoPresentador.Text = IIf(ParteIniciadoraAbono <> "", ParteIniciadoraAbono, ParteInciadora)
            ' Each part is appended only when it is not null: 'Calle Mayor 1', '28001' and
            ' 'Madrid' give 'Calle Mayor 1 28001 Madrid'. A null domicilio leaves a leading space
            ' before the postcode.
            If Not dtDatosEmpresa.Rows(0)("domicilio") Is DBNull.Value Then
                DireccionEmpresa = dtDatosEmpresa.Rows(0)("domicilio")
            End If
            If Not dtDatosEmpresa.Rows(0)("codpostal") Is DBNull.Value Then
                DireccionEmpresa = DireccionEmpresa & " " & (dtDatosEmpresa.Rows(0)("codpostal"))
            End If
            If Not dtDatosEmpresa.Rows(0)("ciudad") Is DBNull.Value Then
                DireccionEmpresa = DireccionEmpresa & " " & dtDatosEmpresa.Rows(0)("ciudad")
            End If


        End If
        dtDatosEmpresa = Nothing

        ' Only remittances with a negative Importe are listed, newest code first. The left join to
        ' the company's own bank agencies supplies the IBAN, BIC and bank/branch names used later;
        ' a remittance with no matching agency row still appears, with those columns null.
        Dim sqlString As String = "SELECT *  FROM Remesa left join agenciasbancpropias on REMESA.CODIGO_EMPRESA = agenciasbancpropias.empresa and REMESA.CODIGO_BANCO_REMESADO = agenciasbancpropias.[ent-ban] and REMESA.CODIGO_SUCURSAL_REMESADO = agenciasbancpropias.agencia  WHERE Codigo_empresa = " & CodigoEmpresa & " and Importe < 0 order by Codigo_Remesa desc"
        Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(sqlString, db)
        Dim da As New SqlClient.SqlDataAdapter(cmd)
        dtRemesas = New DataTable
        da.Fill(dtRemesas)
        GridRemesas.SetDataBinding(dtRemesas, "", True)

        If dtRemesas.Rows.Count = 0 Then
            'No hay remesas
        Else
            iRemesa = 0
        End If
        ' Both dates start as today in dd/MM/yy; the charge date is later copied into the required
        ' execution date.
        txtFechaConfeccionSoporte.Text = Format(Now, "dd/MM/yy")
        dtpFechaCargo.Text = Format(DateTime.Parse(Now), "dd/MM/yy")
        txtNombrePresentador.Text = NombreEmpresa
        Exit Sub
bbb:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub btnGenerarFichero_Click(sender As Object, e As EventArgs) Handles btnGenerarFichero.Click
        Try
            ' Only checks that the box is not blank; whether the code exists in dtRemesas is found
            ' out further down.
            If txtRemesa.Text.Trim = "" Then
                MessageBox.Show("Debe seleccionar una remesa", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            ' Logs process 25 with the remittance code as document before any data is read, so the
            ' entry is written even if generation stops later.
            ProceLog(25, txtRemesa.Text, 0, 0, 0)

            Dim sqlString As String = ""
            ' With CoD 'G', the IBAN comes from ABONADOS and the BIC from TablaBan2, and a receipt
            ' without a subscriber takes its address from TablaClientes. Otherwise a non-empty
            ' IBAN or BIC stored on the receipt overrides those, and the address is built only
            ' from DOMICILIOS and ABONADOS. In both cases NIF and names come from TablaClientes
            ' when no ABONADOS row matches, and TablaBan2 is matched on the first four digits of
            ' the subscriber account.
            If CoD = "G" Then
                sqlString = "SELECT distinct RECIBO.CODIGO_EMPRESA, RECIBO.CODIGO_CLIENTE as CodigoAbonado,(case IsNull(Abonados.codabonado,0) when 0 then TablaClientes.[cli-cif] else ABONADOS.NIF end ) as Nif, (Case IsNull(Abonados.codabonado,0) when 0 then TablaClientes.NombreFactu else ABONADOS.NombreAbonado End) as NombreAbonado, ABONADOS.Nombre2Abonado, (Case IsNull(Abonados.codabonado,0) when 0 then TablaClientes.[cli-raz] else Abonados.NombrePagador End) as NombrePagador,  ABONADOS.CodBanco, ABONADOS.CSucursal, ABONADOS.DC, ABONADOS.NumCuenta, ABONADOS.IBAN as IBAN , TablaBan2.codigoBIC as codigoBIC, RECIBO.CODIGO_REMESA,  RECIBO.SITUACION_EFECTO, ROUND(RECIBO.IMPORTE,2) AS Importe, RECIBO.[IMPORTE_EUROS], RECIBO.[NUMERO_RECIBO], RECIBO.[FECHA_FACTURA], RECIBO.[CLAVE_OFICIAL_BANCARIA],(Case IsNull(Abonados.codabonado,0) when 0 then TablaClientes.[cli-dir] else IsNull(DOMICILIOS.nombreCalle,'') + '  ' + IsNull(convert(nvarchar(10),ABONADOS.NumDomicilio),'') + ' ' +  IsNull(ABONADOS.extnumerodomici1,'') + ' ' +  IsNull(ABONADOS.AmpExtension1,'') end) as Domicilio  , Abonados.PeriodoFacturacion, Recibo.Año, Recibo.Bimestre,Recibo.Fecha_Vencimiento  FROM (((RECIBO LEFT JOIN ABONADOS ON RECIBO.CODIGO_CLIENTE = ABONADOS.CodAbonado AND RECIBO.CODIGO_EMPRESA = ABONADOS.empresa)  left join TablaClientes on Recibo.Codigo_Cliente=TablaClientes.[cli-cli] and Recibo.Codigo_Empresa=TablaClientes.[cli-emp] )  LEFT JOIN DOMICILIOS ON ABONADOS.Domicilio = DOMICILIOS.Codigo AND ABONADOS.ciudad = DOMICILIOS.ciudad AND ABONADOS.empresa = DOMICILIOS.Empresa )  left join TablaBan2 on TablaBan2.[ban2-emp]= Recibo.Codigo_Empresa and TablaBan2.[ban2-ent] = left(Abonados.numcuenta,4)  Where (((RECIBO.CODIGO_EMPRESA) = " & CodigoEmpresa & ") And ((RECIBO.CODIGO_REMESA) = " & Val(txtRemesa.Text) & "))  ORDER BY ABONADOS.CodBanco, ABONADOS.CSucursal, ABONADOS.DC, ABONADOS.NumCuenta "
            Else
                sqlString = "SELECT distinct RECIBO.CODIGO_EMPRESA, RECIBO.CODIGO_CLIENTE as CodigoAbonado, (case IsNull(Abonados.codabonado,0) when 0 then TablaClientes.[cli-cif] else ABONADOS.NIF end) as Nif, (Case IsNull(Abonados.codabonado,0) when 0 then TablaClientes.NombreFactu else ABONADOS.NombreAbonado End) as NombreAbonado, ABONADOS.Nombre2Abonado, (Case IsNull(Abonados.codabonado,0) when 0 then TablaClientes.[cli-raz] else Abonados.NombrePagador End) as NombrePagador,  ABONADOS.CodBanco, ABONADOS.CSucursal, ABONADOS.DC, ABONADOS.NumCuenta, (case isnull(RECIBO.IBAN,'') when '' then ABONADOS.IBAN else RECIBO.IBAN end) as IBAN ,(case isnull(RECIBO.codigoBIC,'') when '' then TablaBan2.codigoBIC else RECIBO.codigoBIC end) as codigoBIC, RECIBO.CODIGO_REMESA,  RECIBO.SITUACION_EFECTO, ROUND(RECIBO.IMPORTE,2) AS Importe, RECIBO.[IMPORTE_EUROS], RECIBO.[NUMERO_RECIBO], RECIBO.[FECHA_FACTURA], RECIBO.[CLAVE_OFICIAL_BANCARIA],IsNull(DOMICILIOS.nombreCalle,'') + '  ' + IsNull(convert(nvarchar(10),ABONADOS.NumDomicilio),'') + ' ' +  IsNull(ABONADOS.extnumerodomici1,'') + ' ' +  IsNull(ABONADOS.AmpExtension1,'') as Domicilio , Abonados.PeriodoFacturacion, Recibo.Año, Recibo.Bimestre,Recibo.Fecha_Vencimiento  FROM (((RECIBO LEFT JOIN ABONADOS ON RECIBO.CODIGO_CLIENTE = ABONADOS.CodAbonado AND RECIBO.CODIGO_EMPRESA = ABONADOS.empresa)  left join TablaClientes on Recibo.Codigo_Cliente=TablaClientes.[cli-cli] and Recibo.Codigo_Empresa=TablaClientes.[cli-emp] )  LEFT JOIN DOMICILIOS ON ABONADOS.Domicilio = DOMICILIOS.Codigo AND ABONADOS.ciudad = DOMICILIOS.ciudad AND ABONADOS.empresa = DOMICILIOS.Empresa ) left join TablaBan2 on TablaBan2.[ban2-emp]= Recibo.Codigo_Empresa and TablaBan2.[ban2-ent] = left(Abonados.numcuenta,4)  Where (((RECIBO.CODIGO_EMPRESA) = " & CodigoEmpresa & ") And ((RECIBO.CODIGO_REMESA) = " & Val(txtRemesa.Text) & "))  ORDER BY ABONADOS.CodBanco, ABONADOS.CSucursal, ABONADOS.DC, ABONADOS.NumCuenta"
            End If

            Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(sqlString, db)
            ' A timeout of 0 lets the receipt query run without a time limit.
            cmd.CommandTimeout = 0
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            Dim dtCombinada As New DataTable
            da.Fill(dtCombinada)
            ' A code with no receipts ends here, before any check or file.
            If dtCombinada.Rows.Count = 0 Then
                MessageBox.Show("Error inesperado: No hay recibos para la remesa seleccionada", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                dtCombinada = Nothing
                Exit Sub
            End If


            ' The copy is iterated while rows are removed from dtCombinada. indice is the current
            ' row's position in the shrinking original, so it advances only when a row is kept.
            ' Example: IBAN lengths 24, 0, 24 keep the first row (indice becomes 1), remove the
            ' second at index 1, then find the third at index 1 and keep it.
            Dim dtCChequeado As DataTable = dtCombinada.Copy
            Dim indice As Integer = 0
            Dim bCadenaMenor24 As Boolean = False
            Dim bBorrados As Boolean = False
            For Each dfila In dtCChequeado.Rows
                ' 24 characters is the length of a Spanish IBAN; shorter values, including empty
                ' ones, drop the receipt after a warning naming its receipt number and client.
                If dfila("IBAN").ToString.Count < 24 Then
                    If dfila("IBAN").ToString.Count = 0 Then
                        Dim swViNormal As DialogResult = MessageBox.Show("No se ha encontrado el código IBAN." & vbCrLf & "Nº recibo: " & dfila("NUMERO_RECIBO") & " - Cliente: " & dfila("CodigoAbonado").ToString, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        If swViNormal = DialogResult.Cancel Then
                            dtCombinada = Nothing
                            Return
                        Else
                            dtCombinada.Rows.RemoveAt(indice)
                            bBorrados = True
                        End If
                    Else
                        Dim swViNormal As DialogResult = MessageBox.Show("Se ha detectado un código IBAN incorrecto." & vbCrLf & "Nº recibo: " & dfila("NUMERO_RECIBO") & " - Cliente: " & dfila("CodigoAbonado").ToString, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        If swViNormal = DialogResult.Cancel Then
                            dtCombinada = Nothing
                            Return
                        Else
                            dtCombinada.Rows.RemoveAt(indice)
                            bBorrados = True
                        End If
                    End If
                Else
                    indice = indice + 1
                End If
            Next
            ' If every receipt was dropped for its IBAN, nothing is written.
            If dtCombinada.Rows.Count = 0 Then
                If bBorrados = True Then
                    MessageBox.Show("No se ha generado el fichero por incidencias con el código IBAN", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
            End If


            Dim dRemesa As DataRow()
            ' The code goes unquoted into the filter and must exist in dtRemesas; an unknown or
            ' non-numeric code makes Select or dRemesa(0) throw, and the outer Catch shows the
            ' error.
            dRemesa = dtRemesas.Select("CODIGO_REMESA = " & txtRemesa.Text & "")

            ' ver ibanProveedor
            If dRemesa(0).Item("IBANCuentaPrincipal").ToString().Count < 24 Then
                MessageBox.Show("El IBAN asociado a la empresa no es correcto", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                dtCombinada = Nothing
                Exit Sub
            End If

            ' ver bic proveedor
            If dRemesa(0).Item("BIC").ToString().Count <> 8 And dRemesa(0).Item("BIC").ToString().Count <> 11 Then
                ' Only 8- or 11-character BICs are accepted for the company's bank; a 10-character
                ' value, for example, stops here.
                MessageBox.Show("El BIC asociado a la empresa no es correcto", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                dtCombinada = Nothing
                Exit Sub
            End If


            ' Object graph for the pain.001 Document: one group header, a single payment
            ' instruction with the company as debtor, and one credit transfer per remaining
            ' receipt with the customer as creditor.
            Dim oCMessage As New norma34.CstmrCdtTrfInitn

            ' **************
            ' GROUPHEADER
            ' **************
            oCMessage.GrpHdr = New norma34.GroupHeader32
            ' The MsgId is the remittance code, a dash, then six time digits ('HH' is the 24-hour
            ' clock) and six ddMMyy digits.
            oCMessage.GrpHdr.MsgId = dtCombinada.Rows(0)("CODIGO_REMESA").ToString & "-" & Now.ToString("HHmmssddMMyy")
            oCMessage.GrpHdr.CreDtTm = FormatDateTime(Now, DateFormat.GeneralDate)
            oCMessage.GrpHdr.NbOfTxs = dtCombinada.Rows.Count   ' Número de recibos
            ' Receipt amounts are stored negative, so the sum is negated: -10.50 and -4.25 give
            ' -14.75, sent as 14.75. Rows dropped for bad IBANs are left out of both this sum and
            ' the count.
            Dim sumaImportes = dtCombinada.Compute("SUM(IMPORTE)", "") * -1     ' Importe total
            oCMessage.GrpHdr.CtrlSumSpecified = True
            oCMessage.GrpHdr.CtrlSum = RoundSys(sumaImportes, 2)    ' Importe total con dos decimales
            oCMessage.GrpHdr.InitgPty = New norma34.PartyIdentification32
            oCMessage.GrpHdr.InitgPty.Nm = QuitarNoValido(NombreEmpresa)
            oCMessage.GrpHdr.InitgPty.Id = New norma34.Party6Choice
            Dim oiid As New norma34.OrganisationIdentification4
            Dim aID(0) As norma34.GenericOrganisationIdentification1
            aID(0) = New norma34.GenericOrganisationIdentification1
            ' Taken from the text box, so any edit the user made to the presenter code is what
            ' gets sent.
            aID(0).Id = txtCodigoPresentador.Text    'Codigo Cliente Presentador
            oiid.Othr = aID
            oCMessage.GrpHdr.InitgPty.Id.Item = oiid


            ' **************
            ' PAYMENTINFO
            ' **************
            Dim aPI(0) As norma34.PaymentInstructionInformation3
            aPI(0) = New norma34.PaymentInstructionInformation3
            ' The payment information id is the bare remittance code, without the time suffix used
            ' in MsgId.
            aPI(0).PmtInfId = dtCombinada.Rows(0)("CODIGO_REMESA").ToString
            aPI(0).PmtMtd = norma34.PaymentMethod3Code.TRF
            aPI(0).BtchBookg = False                                         ' No agrupar recibos
            aPI(0).NbOfTxs = dtCombinada.Rows.Count                          ' Número de recibos
            aPI(0).CtrlSumSpecified = True
            aPI(0).CtrlSum = RoundSys(sumaImportes, 2)                       ' Importe total con dos decimales

            Dim oPTI As New norma34.PaymentTypeInformation19
            Dim oSLVC As New norma34.ServiceLevel8Choice
            oSLVC.ItemElementName = norma34.ItemChoiceType4.Cd
            oSLVC.Item = "SEPA"                                                 ' Se usa SEPA
            oPTI.SvcLvl = oSLVC
            aPI(0).PmtTpInf = oPTI
            ' The execution date comes from the charge-date control's text.
            aPI(0).ReqdExctnDt = dtpFechaCargo.Text                        ' Fecha de ejecución
            aPI(0).Dbtr = New norma34.PartyIdentification32
            aPI(0).Dbtr.Nm = QuitarNoValido(NombreEmpresa)    ' Nombre del proveedor
            aPI(0).Dbtr.PstlAdr = New norma34.PostalAddress6
            aPI(0).Dbtr.PstlAdr.Ctry = "ES"                                         ' País

            Dim aAdr(0) As String
            aAdr(0) = QuitarNoValido(DireccionEmpresa)   ' Dirección del proveedor
            ' Addresses longer than 70 characters are cut to their first 70, so an 85-character
            ' address loses its last 15.
            If aAdr(0).Length > 70 Then
                aAdr(0) = aAdr(0)
                aAdr(0) = aAdr(0).Substring(0, 70)
            End If
            aPI(0).Dbtr.PstlAdr.AdrLine = aAdr  ' La direccion tiene una longitud maxima de 70 caracteres

            aPI(0).DbtrAcct = New norma34.CashAccount16
            aPI(0).DbtrAcct.Id = New norma34.AccountIdentification4Choice
            ' Debtor account and bank come from the remittance's agency row that passed the checks
            ' above.
            aPI(0).DbtrAcct.Id.Item = dRemesa(0).Item("IBANCuentaPrincipal").ToString() ' ibanProveedor
            aPI(0).DbtrAgt = New norma34.BranchAndFinancialInstitutionIdentification4
            aPI(0).DbtrAgt.FinInstnId = New norma34.FinancialInstitutionIdentification7
            aPI(0).DbtrAgt.FinInstnId.BIC = dRemesa(0).Item("BIC").ToString() 'bic

            ' *************************
            ' CREDITTRANSACTIONINFO
            ' *************************
            Dim aCT(dtCombinada.Rows.Count) As norma34.CreditTransferTransactionInformation10

            ' iTrans is the next free slot in aCT and advances once per receipt.
            Dim iTrans = 0
            For Each oRw As DataRow In dtCombinada.Rows
                aCT(iTrans) = New norma34.CreditTransferTransactionInformation10()
                aCT(iTrans).PmtId = New norma34.PaymentIdentification1
                aCT(iTrans).PmtId.EndToEndId = oRw("NUMERO_RECIBO").ToString    ' Número de recibo
                aCT(iTrans).Amt = New norma34.AmountType3Choice
                Dim nImp34 As New norma34.ActiveOrHistoricCurrencyAndAmount
                nImp34.Ccy = "EUR"
                ' Same sign flip as the total: a stored -12.30 becomes 12.30 EUR.
                Dim nImporte As Double = oRw("IMPORTE").ToString * (-1)
                nImp34.Value = RoundSys(nImporte, 2)

                aCT(iTrans).Amt.Item = nImp34

                aCT(iTrans).ChrgBr = norma34.ChargeBearerType1Code.SLEV        ' Aclaración de quien asume comisiones - Normalmente SLEV
                aCT(iTrans).CdtrAgt = New norma34.BranchAndFinancialInstitutionIdentification4
                aCT(iTrans).CdtrAgt.FinInstnId = New norma34.FinancialInstitutionIdentification7
                ' An empty BIC is left as Nothing instead of an empty string.
                If Not oRw("CodigoBIC").ToString = "" Then
                    aCT(iTrans).CdtrAgt.FinInstnId.BIC = oRw("CodigoBIC").ToString      ' Código BIC
                Else
                    aCT(iTrans).CdtrAgt.FinInstnId.BIC = Nothing
                End If
                aCT(iTrans).Cdtr = New norma34.PartyIdentification32
                aCT(iTrans).Cdtr.Nm = QuitarNoValido(oRw("NombreAbonado").ToString)   ' Nombre del cliente
                aCT(iTrans).Cdtr.PstlAdr = New norma34.PostalAddress6
                aCT(iTrans).Cdtr.PstlAdr.Ctry = "ES"                    ' País

                Dim aAdr2(0) As String
                aAdr2(0) = QuitarNoValido(oRw("Domicilio").ToString)  ' Dirección del cliente
                If aAdr2(0).Length > 70 Then
                    aAdr2(0) = aAdr2(0)
                    aAdr2(0) = aAdr2(0).Substring(0, 70)
                End If
                aCT(iTrans).Cdtr.PstlAdr.AdrLine = aAdr2  ' La direccion tiene una longitud maxima de 70 caracteres

                aCT(iTrans).CdtrAcct = New norma34.CashAccount16
                aCT(iTrans).CdtrAcct.Id = New norma34.AccountIdentification4Choice
                ' The creditor IBAN is the one that passed the 24-character check above.
                aCT(iTrans).CdtrAcct.Id.Item = oRw("IBAN").ToString  ' IBAN del cliente

                aCT(iTrans).RmtInf = New norma34.RemittanceInformation5

                Dim aUst(0) As String
                ' The end-to-end id and this remittance text both carry the receipt number, the
                ' text as 'Factura numero ' followed by it.
                aUst(0) = "Factura numero " & oRw("NUMERO_RECIBO").ToString ' Concepto para el cliente
                aCT(iTrans).RmtInf.Ustrd = aUst

                iTrans += 1
            Next

            aPI(0).CdtTrfTxInf = aCT
            oCMessage.PmtInf = aPI

            Dim oDoc As norma34.Document
            oDoc = New norma34.Document
            oDoc.CstmrCdtTrfInitn = oCMessage

            Dim sFile As String
            ' The file name combines the remittance code with today's date as ddMMyyyy; this
            ' StreamWriter constructor overwrites, so generating the same remittance twice on one
            ' day replaces the earlier file.
            sFile = AppPath(True) & "FicherosSEPA\" & "Devolucion_" & txtRemesa.Text & "-" & Format(Now, "ddMMyyyy") & ".xml"

            Dim writer As New System.IO.StreamWriter(sFile)
            ' The serializer is built from the runtime type of the Document object.
            Dim x As New System.Xml.Serialization.XmlSerializer(oDoc.GetType)
            x.Serialize(writer, oDoc)
            ' Closing flushes the writer before validarXML opens the file; reading it unflushed
            ' would show truncated XML.
            writer.Close()


            ' The XML stays on disk whether or not it validates; only the status update and the
            ' success message depend on validation.
            If Not validarXML(sFile) Then
            Else
                'OK actualizar disco

                cmd = New SqlClient.SqlCommand("Update remesa set SITUACION_REMESADO = 'DISCO CREADO' where CODIGO_EMPRESA = " & CodigoEmpresa & " and CODIGO_REMESA=@remesa", db)
                ' The remittance code is passed as a parameter, while the company code is
                ' concatenated.
                cmd.Parameters.AddWithValue("@remesa", txtRemesa.Text)

                cmd.ExecuteNonQuery()

                ' Mirrors the new database status on screen.
                txtSituacion.Text = "DISCO CREADO"

                MessageBox.Show("Fichero creado correctamente." & vbCrLf & "Ruta: " & sFile & "", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the reader reaches the end without the handler flagging an error. An
    ''' exception while reading the file shows a message and returns False, while a missing schema
    ''' file throws before the Try and reaches the caller's Catch.
    ''' </summary>
    Private Function validarXML(fichero As String) As Boolean
        ' Resets the shared state so an error from a previous run cannot fail this one.
        Me.errorValidacion = False
        Me.filaError = 1
        Me.textoError = ""
        Dim settings As New System.Xml.XmlReaderSettings()
        Dim sFileSD As String = System.IO.Path.Combine(AppPath(True) & "FicherosXSD\", "pain.001.001.03.xsd")
        Using schemaReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(sFileSD)
            settings.Schemas.Add(Nothing, schemaReader)
        End Using
        settings.ValidationType = System.Xml.ValidationType.Schema
        ' Warnings are reported as well as errors, and the handler treats both the same way.
        settings.ValidationFlags = System.Xml.Schema.XmlSchemaValidationFlags.ReportValidationWarnings
        ' The handler runs synchronously inside objReader.Read for each schema event.
        AddHandler settings.ValidationEventHandler, New System.Xml.Schema.ValidationEventHandler(AddressOf settings_ValidationEventHandler)
        settings.IgnoreWhitespace = True
        settings.IgnoreComments = True
        Try
            Dim sFileXMLC As String = System.IO.Path.Combine(fichero)
            Using objReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(sFileXMLC, settings)
                ' The flag is checked after each successful Read, so the first node that raised an
                ' event ends the loop with False; otherwise the node's value is kept for a
                ' possible later message.
                Do While objReader.Read()
                    If Me.errorValidacion = True Then
                        Return False
                    Else
                        Me.filaError += 1
                        Me.textoError = objReader.Value
                    End If
                Loop

            End Using
        Catch ex As System.Exception
            ' Reader errors such as malformed XML show their message and return False.
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Sets the flag, then shows the node name taken from the sender reader, the inner exception
    ''' message when there is one (otherwise the event message), and textoError.
    ''' </summary>
    Public Sub settings_ValidationEventHandler(sender As Object, e As System.Xml.Schema.ValidationEventArgs)
        Me.errorValidacion = True
        ' The If below covers both a Nothing exception and a missing inner exception.
        Dim excep As System.Xml.Schema.XmlSchemaValidationException = DirectCast(e.Exception, System.Xml.Schema.XmlSchemaValidationException)
        MessageBox.Show("Hubo una incidencia en la generación del fichero, cerca de la etiqueta " & sender.Name & "." & vbNewLine & vbNewLine & If(excep IsNot Nothing AndAlso excep.InnerException IsNot Nothing, excep.InnerException.Message, e.Message) & vbNewLine & vbNewLine & "Valor: " & Me.textoError, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
    End Sub

    ''' <summary>
    ''' Selects the remittance whose code is in the grid's first column, fills the detail boxes from
    ''' dtRemesas and counts its receipts in the database; the grid is hidden afterwards.
    ''' </summary>
    Private Sub GridRemesas_DoubleClick(sender As Object, e As EventArgs) Handles GridRemesas.DoubleClick
        Try
            ' With no remittances the grid is only hidden.
            If dtRemesas.Rows.Count = 0 Then
                GridRemesas.Visible = False
                Exit Sub
            End If

            Dim dRow As DataRow() = dtRemesas.Select("CODIGO_REMESA = " & GridRemesas.Columns(0).Text & "")
            If dRow.Count > 0 Then

                txtRemesa.Text = dRow(0).Item("CODIGO_REMESA").ToString
                txtSituacion.Text = dRow(0).Item("SITUACION_REMESADO").ToString
                ' Both amount boxes show the remittance Importe with two decimals and a euro sign.
                txtImporte.Text = FormatNumber(dRow(0).Item("IMPORTE").ToString, 2) & "€"
                txtEntidad.Text = dRow(0).Item("CODIGO_BANCO_REMESADO").ToString
                txtNombreEntidad.Text = dRow(0).Item("nom-ent").ToString
                txtOficina.Text = dRow(0).Item("CODIGO_SUCURSAL_REMESADO").ToString
                txtNombreOficina.Text = dRow(0).Item("nom-agen").ToString
                txtIBAN.Text = dRow(0).Item("IBANCuentaPrincipal").ToString
                txtBIC.Text = dRow(0).Item("BIC").ToString
                txtIMPRecibos.Text = FormatNumber(dRow(0).Item("IMPORTE").ToString, 2) & "€"
                ' count(*) returns a single row, so txtNRecibos receives the number of receipts
                ' carrying this remittance code.
                Dim sqlCommand As String = "SELECT count(*) FROM Recibo WHERE Codigo_Empresa = " & CodigoEmpresa & " and Codigo_remesa = " & dRow(0).Item("CODIGO_REMESA").ToString & ""
                Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(sqlCommand, db)
                cmd.CommandTimeout = 0
                Dim da As New SqlClient.SqlDataAdapter(cmd)
                Dim dt As New DataTable
                da.Fill(dt)
                If dt.Rows.Count > 0 Then
                    txtNRecibos.Text = dt.Rows(0).Item(0).ToString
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
    ''' Shows or hides the remittance list; the selection itself happens on double-click.
    ''' </summary>
    Private Sub btnBuscar_Click(sender As Object, e As EventArgs) Handles btnBuscar.Click
        If GridRemesas.Visible = True Then
            GridRemesas.Visible = False
        Else
            GridRemesas.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Enter looks the typed code up in dtRemesas. An empty box, an unknown code or text that
    ''' breaks the filter expression clears the box and opens the grid instead.
    ''' </summary>
    Private Sub txtRemesa_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtRemesa.KeyPress
        If (Asc(e.KeyChar) = 13) Then
            If txtRemesa.Text = "" Then
                GridRemesas.Visible = True
                Exit Sub
            End If
            Dim dRemesa As DataRow()
            Try
                ' The code goes unquoted into the filter, so text such as letters makes Select
                ' throw; the Catch turns that into an empty match.
                dRemesa = dtRemesas.Select("CODIGO_REMESA = " & txtRemesa.Text & "")
            Catch ex As Exception
                dRemesa = New DataRow() {}
            End Try
            If dRemesa.Count > 0 Then
                txtSituacion.Text = dRemesa(0).Item("SITUACION_REMESADO").ToString
                txtImporte.Text = FormatNumber(dRemesa(0).Item("IMPORTE").ToString, 2) & "€"
                txtEntidad.Text = dRemesa(0).Item("CODIGO_BANCO_REMESADO").ToString
                txtNombreEntidad.Text = dRemesa(0).Item("nom-ent").ToString
                txtOficina.Text = dRemesa(0).Item("CODIGO_SUCURSAL_REMESADO").ToString
                txtNombreOficina.Text = dRemesa(0).Item("nom-agen").ToString
                txtIBAN.Text = dRemesa(0).Item("IBANCuentaPrincipal").ToString
                txtBIC.Text = dRemesa(0).Item("BIC").ToString
                txtIMPRecibos.Text = FormatNumber(dRemesa(0).Item("IMPORTE").ToString, 2) & "€"
                Dim sqlCommand As String = "SELECT count(*) FROM Recibo WHERE Codigo_Empresa = " & CodigoEmpresa & " and Codigo_remesa = " & dRemesa(0).Item("CODIGO_REMESA").ToString & ""
                Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(sqlCommand, db)
                Dim da As New SqlClient.SqlDataAdapter(cmd)
                Dim dt As New DataTable
                da.Fill(dt)
                If dt.Rows.Count > 0 Then
                    txtNRecibos.Text = dt.Rows(0).Item(0).ToString
                Else
                    txtNRecibos.Text = 0
                End If
            Else
                txtRemesa.Text = ""
                GridRemesas.Visible = True
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes one row to LOGSISTEMA: company, user, today's date as dd/MM/yyyy text, the time as an
    ''' HHmmss number, process number, type 'P', document, old and new values, and client. The
    ''' values are positional, so they must follow the table's column order.
    ''' </summary>
    Public Sub ProceLog(numProceso As Integer, Optional doc As String = "0", Optional Cli As Long = 0, Optional ant As Double = 0, Optional nue As Double = 0)
        ' Any failure jumps to the end, so a logging error never interrupts the caller.
        On Error GoTo ssalir
        Dim cmd As SqlClient.SqlCommand
        ' Replace turns a comma decimal separator into a dot for SQL, so an ant of 1234,5 is
        ' written as 1234.5.
        cmd = New SqlClient.SqlCommand("INSERT INTO LOGSISTEMA VALUES (" & Trim(CodigoEmpresa) & "," & Trim(CodigoUsuario) & ",'" & Format(Now, "dd/MM/yyyy") & "'," & Format(Now, "HHmmss") & "," & CStr(numProceso) & ",'" & "P" & "',@doc," & Replace(ant, ",", ".") & "," & Replace(nue, ",", ".") & "," & Cli & ")", db)
        cmd.Parameters.AddWithValue("@doc", doc)
        'Proceso=P (Procesos)
        cmd.ExecuteNonQuery()
ssalir:
    End Sub

End Class
