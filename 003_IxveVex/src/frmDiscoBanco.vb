' Builds a SEPA direct-debit XML file (an ISO 20022 pain.008 customer direct debit initiation) for
' one remittance, checks it against a schema and, when it passes, marks the remittance and its
' first-time debtors as processed. Form load reads the company's SEPA settings and address into
' private fields and fills a grid with the company's remittances and their bank-account data.
' Picking a remittance by double-click or Enter copies its data into text boxes, which the
' generation step reads back. Generation loads the receipts and asks the user about each one
' lacking a name or a usable IBAN. It splits the rest into a recurring batch and a first-debit
' batch, serializes the object tree and hands the file to validarXML, whose schema events reach
' the handler through the public error fields. The receipt query, the mandate id format and the
' debtor names depend on Datos.CoD and on the company settings.
Imports System.IO
Imports System.Xml
Imports System.Xml.Schema

Public Class frmDiscoBanco
    ''' <summary>
    ''' Shared between validarXML and settings_ValidationEventHandler: the handler sets
    ''' errorValidacion, and validarXML checks it after each node it reads.
    ''' </summary>
    Public errorValidacion As Boolean
    ''' <summary>
    ''' Count of nodes read so far during validation, starting at 1. It is reset on each validarXML
    ''' call.
    ''' </summary>
    Public filaError As Integer
    ''' <summary>
    ''' Value of the last node read. The validation handler shows it as "Valor" so the user can see
    ''' where the schema complaint arose.
    ''' </summary>
    Public textoError As String
    ''' <summary>
    ''' Company presenter code read at load. Selecting a remittance falls back to it when that
    ''' remittance's bank account has no NormaSEPA value of its own.
    ''' </summary>
    Private ParteIniciadora As String
    ''' <summary>
    ''' Mandate id format code from the company row. Generation refuses to run when it is blank, and
    ''' "CF", "CU" and "CL" choose how a missing mandate id is built.
    ''' </summary>
    Private Mandatario As String
    ''' <summary>
    ''' True only when the company's IdentificadorSEPACliente text is exactly "1". Only then is the
    ''' client's stored mandate id used for receipts that carry none.
    ''' </summary>
    Private IdentificadorSEPAClinte As Boolean
    ''' <summary>
    ''' Compared with 1 in the first-debit batch to decide whether a client's previous IBAN is
    ''' written as a mandate amendment. A null column gives 0.
    ''' </summary>
    Private GuardarIbanAnterior As Long
    ''' <summary>
    ''' Remittances with amount above zero, joined to the company's own bank accounts. The grid,
    ''' both selection handlers and generation all look rows up here by CODIGO_REMESA.
    ''' </summary>
    Private dtRemesas As DataTable
    Private dtAux As DataTable
    Private iRemesa As Integer
    Private Idioma As String
    ''' <summary>
    ''' Street, postcode and city joined with spaces. It becomes the creditor address line, cut to
    ''' 70 characters.
    ''' </summary>
    Private DireccionEmpresa As String

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the company row once, then loads the remittance list and sets the form's defaults.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Any failing statement jumps to L0, which shows the error and resumes at the following
        ' statement, so one bad column does not stop the rest of the load.
        On Error GoTo L0

        dtRemesas = New DataTable
        dtAux = New DataTable

        'cargar código presentador-parte iniciadora
        Dim dtDatosCom As New DataTable
        ' One row per company is expected. Only row 0 is read, and every company setting below is
        ' skipped when no row comes back.
        Dim oCmd As New SqlClient.SqlCommand("Select * from empresa where codigoempresa=@Empresa", Datos.db)
        oCmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
        Dim oDa As New SqlClient.SqlDataAdapter(oCmd)
        oDa.Fill(dtDatosCom)
        If dtDatosCom.Rows.Count > 0 Then
            ' NormaSEPA is read twice: here as the fallback presenter code, and below straight
            ' into txtCodigoPresentador.
            ParteIniciadora = dtDatosCom.Rows.Item(0)("NormaSEPA").ToString
            Datos.NombreEmpresa = dtDatosCom.Rows.Item(0)("NombreEmpresa").ToString
            Mandatario = dtDatosCom.Rows.Item(0)("MandatarioSepa").ToString

            ' The column is converted through its text into a Long, so a value such as "1" gives
            ' 1.
            If (dtDatosCom.Rows.Item(0)("GuardarIbanAnterior") IsNot DBNull.Value) Then
                GuardarIbanAnterior = dtDatosCom.Rows.Item(0)("GuardarIbanAnterior").ToString
            Else
                GuardarIbanAnterior = 0
            End If

            Dim identificadorSEPARecibo As String = dtDatosCom.Rows.Item(0)("IdentificadorSEPACliente").ToString
            ' Any other text, including an empty string from a null column, leaves the flag False.
            IdentificadorSEPAClinte = IIf(identificadorSEPARecibo = "1", True, False)
        End If

        ' "E" is used when there is no company row, when the column is null, and when it is an
        ' empty string.
        If dtDatosCom.Rows.Count = 0 Then
            Idioma = "E"
        Else
            If dtDatosCom.Rows(0)("idioma") IsNot DBNull.Value Then
                If dtDatosCom.Rows(0)("idioma") <> "" Then
                    Idioma = dtDatosCom.Rows(0)("idioma")
                Else
                    Idioma = "E"
                End If
            Else
                Idioma = "E"
            End If
            ' This is the presenter code shown before any remittance is chosen. Selecting a
            ' remittance may replace it with the bank account's own code.
            txtCodigoPresentador.Text = dtDatosCom.Rows.Item(0)("NormaSepa").ToString
            ' Each part is appended only if not null. With a null street and postcode 28001, the
            ' result starts with a space, as " 28001 Madrid".
            If dtDatosCom.Rows(0)("domicilio") IsNot DBNull.Value Then
                DireccionEmpresa = dtDatosCom.Rows(0)("domicilio")
            End If
            If dtDatosCom.Rows(0)("codpostal") IsNot DBNull.Value Then
                DireccionEmpresa = DireccionEmpresa & " " & dtDatosCom.Rows(0)("codpostal")
            End If
            If dtDatosCom.Rows(0)("ciudad") IsNot DBNull.Value Then
                DireccionEmpresa = DireccionEmpresa & " " & dtDatosCom.Rows(0)("ciudad")
            End If
        End If
        dtDatosCom = Nothing

        Dim sSql As String
        ' The left join adds the remitting bank account's columns (IBANCuentaPrincipal, BIC,
        ' NormaSEPA, BicAlternativo, entity and branch names) to each remittance, which later code
        ' reads by name. Newest remittances come first.
        sSql = "SELECT *  FROM Remesa left join agenciasbancpropias on REMESA.CODIGO_EMPRESA = agenciasbancpropias.empresa and REMESA.CODIGO_BANCO_REMESADO = agenciasbancpropias.[ent-ban] and REMESA.CODIGO_SUCURSAL_REMESADO = agenciasbancpropias.agencia  WHERE Codigo_empresa = @Empresa and Importe > 0 order by Codigo_Remesa desc"

        Dim cmdMov As New SqlClient.SqlCommand(sSql, Datos.db)
        cmdMov.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
        Dim daMov = New SqlClient.SqlDataAdapter(cmdMov)
        dtRemesas = New DataTable
        daMov.Fill(dtRemesas)
        ' The grid shows the DataTable directly, so the rows it lists are the same rows the Select
        ' calls search.
        GridRemesas.SetDataBinding(dtRemesas, "", True)
        If dtRemesas.Rows.Count <> 0 Then
            iRemesa = 0
        End If

        txtFechaConfeccionSoporte.Text = Format(Now, "dd/MM/yy")
        ' The collection date starts as today. Generation later sends this control's text as the
        ' requested collection date of both batches.
        dtpFechaCargo.Text = Format(Date.Parse(Now), "dd/MM/yy")

        txtNombrePresentador.Text = Datos.NombreEmpresa
        ' Selects the first local instrument entry. Its text is copied into each batch's LclInstrm
        ' code.
        cmbCORE.SelectedIndex = 0
        Exit Sub

' Shared error target for the On Error statement. Resume Next returns to the statement after the
' one that failed.
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Builds, writes and validates the pain.008 file for the remittance in txtRemesa. It updates
    ''' the database only when validation succeeds.
    ''' </summary>
    Private Sub btnGenerarFichero_Click(sender As Object, e As EventArgs) Handles btnGenerarFichero.Click
        Try
            ' A remittance must have been chosen through the grid or the Enter key, since later
            ' steps read its row from dtRemesas.
            If txtRemesa.Text.Trim = "" Then
                MessageBox.Show("Debe seleccionar una remesa", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            ' Without a mandate id format, receipts that carry no mandate id could not get one
            ' generated.
            If Mandatario.Trim = "" Then
                MessageBox.Show("Debe seleccionar un formato para el identificador de mandato", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            ' Writes an audit row for process 25 with the remittance code as the document, before
            ' any other work.
            ProceLog(25, txtRemesa.Text)

            'CONTROL DE TRATAMIENTO RECIBOS PRIMEROS 
            Dim cmd As SqlClient.SqlCommand
            Dim da As New SqlClient.SqlDataAdapter
            ' The row comes back only when the company's SepaNoFirst is 1; a null counts as 0.
            cmd = New SqlClient.SqlCommand("Select SepaNoFirst from Empresa where codigoempresa=@Empresa and isnull(SepaNoFirst,0)=1", Datos.db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            da = New SqlClient.SqlDataAdapter(cmd)
            Dim dtFirstR As New DataTable
            da.Fill(dtFirstR)
            If dtFirstR.Rows.Count <> 0 Then
                ' Marks every receipt of the remittance as not first. All of them then land in the
                ' recurring batch. The same command object is reused, so @Empresa keeps its value.
                cmd.CommandText = "update REcibo set First='N' from Recibo where codigo_empresa=@Empresa and Codigo_Remesa= " & Val(txtRemesa.Text) & ""
                cmd.CommandTimeout = 0
                cmd.ExecuteNonQuery()
            End If


            Dim sSql As String = ""
            ' Three receipt queries. "C" prefers IBAN and BIC stored on the receipt and adds the
            ' city text. "G" takes them only from the client. Any other value resolves a
            ' distributor client through Comercializadoras.
            If Datos.CoD = "C" Then
                ' IBAN and BIC come from the receipt when non-empty, else from Abonados when the
                ' client exists there, else from TablaClientes. First uses the receipt's value
                ' unless it is empty.
                sSql = "SELECT distinct RECIBO.CODIGO_EMPRESA, RECIBO.CODIGO_CLIENTE as CodigoAbonado, Abonados.FechaModificacionBanco, " & _
                       " Abonados.BancoExtranjero, Abonados.CUPS, " & _
                       " ISNULL(Abonados.CodAbonado,0) as existeAbonado,TablaClientes.[cli-raz] as nombreRaz, ABONADOS.NombrePagador, abonados.nombreTitular, abonados.nombreFactu, " & _
                       "  (case isnull(RECIBO.IBAN,'') when '' then (Case isnull(Abonados.codabonado,0) when 0 then tablaclientes.IBAN else ABONADOS.IBAN end) else recibo.IBAN end) as IBAN, " & _
                       "  isnull(recibo.IdentificadoSepa,'') as IdentificadoSEPARecibo, " & _
                       " isnull(Abonados.IdentificadoSEPA,'') as IdentificadoSEPAAbonado, " & _
                       " (case isnull(recibo.First,'') when '' then Abonados.First else recibo.First End) as First, " & _
                       " (Case isnull(Recibo.CodigoBIC,'') when '' then (Case isnull(Abonados.codabonado,0) when 0 then tablaclientes.codigoBIC else ABONADOS.CodigoBIC end) else recibo.CodigoBIC end) as CodigoBIC, " & _
                       " RECIBO.CODIGO_REMESA, " & _
                       " RECIBO.SITUACION_EFECTO, round(RECIBO.IMPORTE,2) as Importe, RECIBO.[NUMERO_RECIBO], " & _
                       " RECIBO.[FECHA_FACTURA], " & _
                       " IsNull(DOMICILIOS.nombreCalle,'') + '  ' + IsNull(convert(nvarchar(10),ABONADOS.NumDomicilio),'') + ' ' + " & _
                       "  IsNull(ABONADOS.extnumerodomici1,'') + ' ' + " & _
                       " IsNull(ABONADOS.AmpExtension1,'') as Domicilio,Ciudades.[texto-ciudad],Abonados.IbanAnterior,Abonados.FechaFirmaCore  " & _
                       "  FROM (((RECIBO LEFT JOIN ABONADOS ON RECIBO.CODIGO_CLIENTE = ABONADOS.CodAbonado AND RECIBO.CODIGO_EMPRESA = ABONADOS.empresa)" & _
                       "   left join TablaClientes on Recibo.Codigo_Cliente=TablaClientes.[cli-cli] and Recibo.Codigo_Empresa=TablaClientes.[cli-emp] ) " & _
                       "  left join DOMICILIOS ON ABONADOS.Domicilio = DOMICILIOS.Codigo AND ABONADOS.ciudad = DOMICILIOS.ciudad AND ABONADOS.empresa = DOMICILIOS.Empresa)" & _
                       " left join Ciudades on Abonados.ciudad=ciudades.codigo and abonados.empresa=ciudades.empresa " & _
                       " Where (((RECIBO.CODIGO_EMPRESA) = @Empresa) And ((RECIBO.CODIGO_REMESA) = " & Val(txtRemesa.Text) & ")) "

            ElseIf Datos.CoD = "G" Then
                ' Unlike the "C" query, the receipt's own IBAN and BIC are ignored here. The query
                ' also has no city column, so the address text in the remittance information is
                ' only built for "C".
                sSql = "SELECT distinct RECIBO.CODIGO_EMPRESA, RECIBO.CODIGO_CLIENTE as CodigoAbonado, Abonados.FechaModificacionBanco, " & _
                       " Abonados.BancoExtranjero, Abonados.CUPS, " & _
                       " ISNULL(Abonados.CodAbonado,0) as existeAbonado,TablaClientes.[cli-raz] as nombreRaz, ABONADOS.NombrePagador, abonados.nombreTitular, abonados.nombreFactu, " & _
                       "  (Case isnull(Abonados.codabonado,0) when 0 then tablaclientes.IBAN else ABONADOS.IBAN end) as IBAN, " & _
                       "  isnull(recibo.IdentificadoSepa,'') as IdentificadoSEPARecibo," & _
                       " isnull(Abonados.IdentificadoSEPA,'') as IdentificadoSEPAAbonado, " & _
                       " (case isnull(recibo.First,'') when '' then Abonados.First else recibo.First End) as First, " & _
                       " (Case isnull(Abonados.codabonado,0) when 0 then tablaclientes.codigoBIC else ABONADOS.CodigoBIC end) as CodigoBIC, " & _
                       " RECIBO.CODIGO_REMESA, " & _
                       " RECIBO.SITUACION_EFECTO, round(RECIBO.IMPORTE,2) as Importe, RECIBO.[NUMERO_RECIBO], " & _
                       " RECIBO.[FECHA_FACTURA], " & _
                       " IsNull(DOMICILIOS.nombreCalle,'') + '  ' + IsNull(convert(nvarchar(10),ABONADOS.NumDomicilio),'') + ' ' + " & _
                       "  IsNull(ABONADOS.extnumerodomici1,'') + ' ' + " & _
                       " IsNull(ABONADOS.AmpExtension1,'') as Domicilio,Abonados.IbanAnterior,Abonados.FechaFirmaCore " & _
                       " FROM (((RECIBO LEFT JOIN ABONADOS ON RECIBO.CODIGO_CLIENTE = ABONADOS.CodAbonado AND RECIBO.CODIGO_EMPRESA = ABONADOS.empresa)  " & _
                       "  left join TablaClientes on Recibo.Codigo_Cliente=TablaClientes.[cli-cli] and Recibo.Codigo_Empresa=TablaClientes.[cli-emp] ) " & _
                       "  left join DOMICILIOS ON ABONADOS.Domicilio = DOMICILIOS.Codigo AND ABONADOS.ciudad = DOMICILIOS.ciudad AND ABONADOS.empresa = DOMICILIOS.Empresa) " & _
                       " Where (((RECIBO.CODIGO_EMPRESA) = @Empresa) And ((RECIBO.CODIGO_REMESA) = " & Val(txtRemesa.Text) & "))"
            Else 'Datos.CoD="D"
                ' When ComercialDistri is set, the code, name, mandate id, IBAN, BIC and address
                ' come from the distributor's client and Abonados rows. This query yields
                ' NombreAbonado instead of the separate name columns used by the other two
                ' queries.
                sSql = "SELECT distinct RECIBO.CODIGO_EMPRESA, " & _
                       " (Case IsNull(RECIBO.ComercialDistri,0) when 0 then RECIBO.CODIGO_CLIENTE else clientesCom.[cli-cli] End) as CodigoAbonado, Abonados.FechaModificacionBanco," & _
                       " Abonados.BancoExtranjero, Abonados.CUPS," & _
                       " (Case isnull(recibo.comercialdistri,0) when 0 then (Case IsNull(Abonados.codabonado,0) when 0 then TablaClientes.[cli-raz] else ABONADOS.NombreAbonado End) else clientesCom.[cli-raz] end) as NombreAbonado, " & _
                       " (Case IsNull(RECIBO.ComercialDistri,0) when 0 then recibo.IdentificadoSEPA else Abonadoscom.IdentificadoSepa end)  as IdentificadoSEPARecibo, " & _
                       "  (Case IsNull(RECIBO.ComercialDistri,0) when 0 then recibo.IdentificadoSEPA else Abonadoscom.IdentificadoSepa End) as IdentificadoSEPAAbonado, " & _
                       " (case isnull(recibo.First,'') when '' then Abonados.First else recibo.First End) as First," & _
                       " (case isnull(recibo.IBAN,'') when '' then (Case isnull(recibo.comercialDistri,0) when 0 then (Case isnull(Abonados.codabonado,0) when 0 then tablaclientes.IBAN else ABONADOS.IBAN end) else clientesCom.IBAN end) else recibo.IBAN end) as IBAN, " & _
                       " (case isnull(recibo.CodigoBIC,'') when '' then (Case isnull(recibo.comercialdistri,0) when 0 then (Case isnull(Abonados.codabonado,0) when 0 then tablaclientes.codigoBIC else ABONADOS.CodigoBIC end) else clientesCom.CodigoBIC end) else recibo.CodigoBIC end) as CodigoBIC, " & _
                       " RECIBO.CODIGO_REMESA, RECIBO.SITUACION_EFECTO, round(RECIBO.IMPORTE,2) as Importe," & _
                       " RECIBO.[NUMERO_RECIBO], RECIBO.[FECHA_FACTURA]," & _
                       " (Case isnull(Recibo.ComercialDistri,0) when 0 then IsNull(DOMICILIOS.nombreCalle,'') + '  ' + IsNull(convert(nvarchar(10),ABONADOS.NumDomicilio),'') + ' ' + " & _
                       "  IsNull(ABONADOS.extnumerodomici1,'') + ' ' + " & _
                       " IsNull(ABONADOS.AmpExtension1,'') else clientesCom.[cli-dir] end) as Domicilio,Abonados.IbanAnterior,Abonados.FechaFirmaCore " & _
                       " FROM ((((((RECIBO LEFT JOIN ABONADOS ON RECIBO.CODIGO_CLIENTE = ABONADOS.CodAbonado AND RECIBO.CODIGO_EMPRESA = ABONADOS.empresa) " & _
                       "  left join TablaClientes on Recibo.Codigo_Cliente=TablaClientes.[cli-cli] and Recibo.Codigo_Empresa=TablaClientes.[cli-emp] ) " & _
                       "  left join DOMICILIOS ON ABONADOS.Domicilio = DOMICILIOS.Codigo AND ABONADOS.ciudad = DOMICILIOS.ciudad AND ABONADOS.empresa = DOMICILIOS.Empresa) " & _
                       "  left join Comercializadoras com on com.Empresa = RECIBO.CODIGO_EMPRESA and com.Cliente = RECIBO.ComercialDistri) " & _
                       " left join TablaClientes clientesCom on clientesCom.[cli-emp] = com.Empresa and clientesCom.[cli-cli] = com.Cliente)" & _
                       " left join Abonados Abonadoscom on Abonadoscom.Empresa = com.Empresa and Abonadoscom.codabonado = com.Cliente)" & _
                       " Where (((RECIBO.CODIGO_EMPRESA) = @Empresa) And ((RECIBO.CODIGO_REMESA) = " & Val(txtRemesa.Text) & ")) "
            End If


            Dim cmd1 As New SqlClient.SqlCommand(sSql, Datos.db)
            cmd1.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            ' A timeout of 0 lets the receipt query run without a time limit.
            cmd1.CommandTimeout = 0
            Dim da1 As New SqlClient.SqlDataAdapter(cmd1)
            Dim dtRecibos As New DataTable
            da1.Fill(dtRecibos)

            If dtRecibos.Rows.Count = 0 Then
                MessageBox.Show("Error inesperado: No hay recibos para la remesa seleccionada",
                                "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                dtRecibos = Nothing
                Exit Sub
            End If

            ' The loop walks a copy so rows can be removed from dtRecibos without disturbing the
            ' enumerator.
            Dim dtRecibosAux As DataTable = dtRecibos.Copy()
            Dim i As Integer = 0
            Dim bIbanIncorrecto As Boolean = False
            ' i tracks the same row's position in dtRecibos. It grows only when a row is kept,
            ' because each removal shifts later rows down by one. With rows A, B, C and B lacking
            ' an IBAN: A is kept and i becomes 1, B is removed at 1, C moves to 1 and is kept
            ' there.
            For Each row In dtRecibosAux.Rows
                ' Under "D" the resolved NombreAbonado must be non-blank. Cancel aborts the whole
                ' generation, and OK drops just this receipt.
                If Datos.CoD = "D" Then
                    If row("NombreAbonado").ToString.Trim = "" Then
                        If MessageBox.Show("No se ha encontrado Nombre para el abonado." & vbCrLf & "Cliente: " & row("CodigoAbonado").ToString,
                                           "Welnerio", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then
                            dtRecibos = Nothing
                            Exit Sub
                        End If
                        dtRecibos.Rows.RemoveAt(i)
                        Continue For
                    End If
                Else
                    ' Other modes drop the receipt only when the client name, payer name and
                    ' holder name are all blank.
                    If row("nombreRaz").ToString.Trim = "" And row("nombrePagador").ToString.Trim = "" And row("nombreTitular").ToString.Trim = "" Then
                        If MessageBox.Show("No se ha encontrado Nombre para el abonado." & vbCrLf & "Cliente: " & row("CodigoAbonado").ToString,
                                           "Welnerio", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then
                            dtRecibos = Nothing
                            Exit Sub
                        End If
                        dtRecibos.Rows.RemoveAt(i)
                        Continue For
                    End If
                End If

                ' A null IBAN gives an empty string, so it is caught here as missing.
                If row("IBAN").ToString.Count = 0 Then
                    If MessageBox.Show("No se ha encontrado el código IBAN." & vbCrLf & "Nº recibo: " & row("NUMERO_RECIBO") & " - Cliente: " & row("CodigoAbonado").ToString,
                                       "Welnerio", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then
                        dtRecibos = Nothing
                        Exit Sub
                    End If
                    dtRecibos.Rows.RemoveAt(i)
                    bIbanIncorrecto = True
                    Continue For
                Else
                    ' Only domestic clients (BancoExtranjero null or empty) are length-checked. A
                    ' foreign IBAN of any non-zero length passes.
                    If row("BancoExtranjero").ToString() = "" Then
                        If row("IBAN").ToString.Count < 24 Then
                            If MessageBox.Show("Se ha detectado un código IBAN incorrecto." & vbCrLf & "Nº recibo: " & row("NUMERO_RECIBO") & " - Cliente: " & row("CodigoAbonado").ToString,
                                               "Welnerio", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then
                                dtRecibos = Nothing
                                Exit Sub
                            End If
                            dtRecibos.Rows.RemoveAt(i)
                            bIbanIncorrecto = True
                            Continue For
                        End If
                    End If
                End If
                i += 1
            Next

            ' Every receipt was dropped. A message appears only if at least one drop was for an
            ' IBAN problem.
            If dtRecibos.Rows.Count = 0 Then
                If bIbanIncorrecto Then
                    MessageBox.Show("No se ha generado el fichero por incidencias con el código IBAN",
                                       "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                Else
                    Exit Sub
                End If
            End If

            'Datos de la remesa
            Dim dtRemesa As DataRow() = dtRemesas.Select("CODIGO_REMESA = " & txtRemesa.Text)
            'comprobar que el iban y bic de la empresa está correcto
            If dtRemesa(0).Item("IBANCuentaPrincipal").ToString.Count < 24 Then
                ' The company account is taken from the remittance's row in dtRemesas, matched on
                ' txtRemesa. Its IBAN must have at least 24 characters.
                MessageBox.Show("El IBAN asociado a la empresa no es correcto", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                dtRecibos = Nothing
                Exit Sub
            End If
            ' The company BIC must be exactly 8 or 11 characters long.
            If dtRemesa(0).Item("BIC").ToString.Count <> 8 And dtRemesa(0).Item("BIC").ToString.Count <> 11 Then
                MessageBox.Show("El BIC asociado a la empresa no es correcto", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                dtRecibos = Nothing
                Exit Sub
            End If

            'configurar barra de progreso
            pbr.Visible = True
            pbr.Minimum = 0
            ' Uses the number of receipts kept for the file, plus one. The FRST loop restarts w
            ' at 0, so the bar goes back.
            pbr.Maximum = dtRecibos.Rows.Count + 1
            pbr.Value = 0


            'valores de GrpHdr
            Dim CstmrDrctDbInitn As New CstmrDrctDbInitn
            ' Group header of the message. Its counts and totals cover both batches together.
            CstmrDrctDbInitn.GrpHdr = New GroupHeader39
            ' MsgId is the remittance code, a dash, then the time and date as HHmmssddMMyy, 12
            ' digits. HH is the 24-hour clock, so a morning run and an afternoon run at the same
            ' clock time produce different ids.
            CstmrDrctDbInitn.GrpHdr.MsgId = dtRecibos.Rows(0)("CODIGO_REMESA").ToString & "-" & Now.ToString("HHmmssddMMyy")
            ' The creation time is the moment of generation.
            CstmrDrctDbInitn.GrpHdr.CreDtTm = FormatDateTime(Now)
            ' Only receipts that survived the checks are counted.
            CstmrDrctDbInitn.GrpHdr.NbOfTxs = dtRecibos.Rows.Count
            ' The sum covers IMPORTE, which the query already rounded to two decimals.
            Dim Suma = dtRecibos.Compute("SUM(IMPORTE)", "")
            Dim impG As Double = 0
            If txtGastos.Text <> "" Then
                ' A dot in the fee is turned into a comma before parsing with the current culture.
                ' If parsing fails, TryParse leaves impG at 0.
                Double.TryParse(txtGastos.Text.Replace(".", ","), impG)
            End If
            CstmrDrctDbInitn.GrpHdr.CtrlSumSpecified = True
            ' The fee is added once per receipt. For receipts of 10.00, 20.50 and 5.25 with a fee
            ' of 1.5, the total is 35.75 + 1.5 × 3 = 40.25.
            CstmrDrctDbInitn.GrpHdr.CtrlSum = Format(Suma + (impG * dtRecibos.Rows.Count), "F")
            CstmrDrctDbInitn.GrpHdr.InitgPty = New PartyIdentification32
            ' QuitarNoValido filters the company name before it goes into the XML.
            CstmrDrctDbInitn.GrpHdr.InitgPty.Nm = Datos.QuitarNoValido(Datos.NombreEmpresa)
            CstmrDrctDbInitn.GrpHdr.InitgPty.Id = New Party6Choice
            Dim OrganisationIdentification4 As New OrganisationIdentification4
            ReDim OrganisationIdentification4.Othr(0)
            OrganisationIdentification4.Othr(0) = New GenericOrganisationIdentification1
            ' The initiating party is identified by the presenter code shown on screen, which may
            ' come from the bank account or from the company.
            OrganisationIdentification4.Othr(0).Id = txtCodigoPresentador.Text
            CstmrDrctDbInitn.GrpHdr.InitgPty.Id.Item = OrganisationIdentification4

            Dim dView As DataView
            dView = New DataView(dtRecibos)
            ' primeros is set when at least one receipt has First = 'S'. Those receipts go to a
            ' separate first-debit batch.
            dView.RowFilter = "First = 'S'"
            Dim primeros As Boolean
            If dView.Count > 0 Then
                primeros = True
            Else
                primeros = False
            End If

            ' This filter holds all other receipts, including those with a null First. It stays in
            ' force while the recurring batch is built below.
            dView.RowFilter = "First is null or First <> 'S'"
            Dim r As Boolean
            If dView.ToTable().Rows.Count <> 0 Then
                r = True
            Else
                r = False
            End If

            ' The array's upper bound is 1 only when both kinds of receipt exist, which gives two
            ' payment blocks. Otherwise there is a single block.
            Dim PaymentInstructionInformation4(IIf(primeros And r, 1, 0)) As PaymentInstructionInformation4
            'valores de PmtInf
            If r = True Then
                ' The recurring batch always uses slot 0. Its PmtInfId is the bare remittance
                ' code.
                PaymentInstructionInformation4(0) = New PaymentInstructionInformation4
                PaymentInstructionInformation4(0).PmtInfId = dtRecibos.Rows(0)("CODIGO_REMESA").ToString
                PaymentInstructionInformation4(0).PmtMtd = PaymentMethod2Code.DD
                PaymentInstructionInformation4(0).BtchBookg = False
                ' Count and total are taken from the filtered view, so they cover only the
                ' non-first receipts.
                PaymentInstructionInformation4(0).NbOfTxs = dView.ToTable().Rows.Count

                PaymentInstructionInformation4(0).CtrlSumSpecified = True
                Dim suma2 = dView.ToTable().Compute("SUM(IMPORTE)", "")
                ' Same formula as the group total, limited to this batch: batch sum plus fee times
                ' batch count.
                PaymentInstructionInformation4(0).CtrlSum = Format(suma2 + (impG * dView.ToTable().Rows.Count), "F")

                PaymentInstructionInformation4(0).PmtTpInf = New PaymentTypeInformation20
                PaymentInstructionInformation4(0).PmtTpInf.SvcLvl = New ServiceLevel8Choice
                PaymentInstructionInformation4(0).PmtTpInf.SvcLvl.ItemElementName = ItemChoiceType4.Cd
                PaymentInstructionInformation4(0).PmtTpInf.SvcLvl.Item = "SEPA"
                PaymentInstructionInformation4(0).PmtTpInf.LclInstrm = New LocalInstrument2Choice
                PaymentInstructionInformation4(0).PmtTpInf.LclInstrm.ItemElementName = ItemChoiceType5.Cd
                ' The combo's text is sent as the local instrument code.
                PaymentInstructionInformation4(0).PmtTpInf.LclInstrm.Item = cmbCORE.Text
                PaymentInstructionInformation4(0).PmtTpInf.SeqTpSpecified = True
                ' RCUR marks these debits as recurring under an existing mandate.
                PaymentInstructionInformation4(0).PmtTpInf.SeqTp = SequenceType1Code.RCUR
                ' The date picker's text is converted implicitly to the requested collection date.
                PaymentInstructionInformation4(0).ReqdColltnDt = dtpFechaCargo.Text

                PaymentInstructionInformation4(0).Cdtr = New PartyIdentification32
                PaymentInstructionInformation4(0).Cdtr.Nm = Datos.QuitarNoValido(Datos.NombreEmpresa)
                PaymentInstructionInformation4(0).Cdtr.PstlAdr = New PostalAddress6
                PaymentInstructionInformation4(0).Cdtr.PstlAdr.Ctry = "ES"
                ' The address goes in a one-element array because AdrLine takes an array of lines.
                Dim strAdr(0) As String
                strAdr(0) = Datos.QuitarNoValido(DireccionEmpresa)
                ' Cut to the first 70 characters. A longer address loses its tail, usually the
                ' city.
                If strAdr(0).Length > 70 Then
                    strAdr(0) = strAdr(0).Substring(0, 70)
                End If
                ' AdrLine is left unset when the filtered address is empty, so the creditor then
                ' has only its country.
                If strAdr(0).Length > 0 Then
                    strAdr(0) = strAdr(0)
                    PaymentInstructionInformation4(0).Cdtr.PstlAdr.AdrLine = strAdr
                End If

                PaymentInstructionInformation4(0).CdtrAcct = New CashAccount16
                PaymentInstructionInformation4(0).CdtrAcct.Id = New AccountIdentification4Choice
                ' The creditor account and agent come from the remittance's bank account that
                ' passed the length checks above.
                PaymentInstructionInformation4(0).CdtrAcct.Id.Item = dtRemesa(0).Item("IBANCuentaPrincipal").ToString
                PaymentInstructionInformation4(0).CdtrAgt = New BranchAndFinancialInstitutionIdentification4
                PaymentInstructionInformation4(0).CdtrAgt.FinInstnId = New FinancialInstitutionIdentification7
                PaymentInstructionInformation4(0).CdtrAgt.FinInstnId.BIC = dtRemesa(0).Item("BIC").ToString
                PaymentInstructionInformation4(0).ChrgBr = ChargeBearerType1Code.SLEV
                PaymentInstructionInformation4(0).CdtrSchmeId = New PartyIdentification32
                PaymentInstructionInformation4(0).CdtrSchmeId.Id = New Party6Choice
                ' The creditor scheme id is the presenter code under the proprietary scheme name
                ' "SEPA".
                Dim PersonIdentification5 As New PersonIdentification5
                ReDim PersonIdentification5.Othr(0)
                PersonIdentification5.Othr(0) = New GenericPersonIdentification1
                PersonIdentification5.Othr(0).Id = txtCodigoPresentador.Text
                PersonIdentification5.Othr(0).SchmeNm = New PersonIdentificationSchemeName1Choice
                Dim ProtryChoice As ItemChoiceType1 = ItemChoiceType1.Prtry
                PersonIdentification5.Othr(0).SchmeNm.ItemElementName = ProtryChoice
                PersonIdentification5.Othr(0).SchmeNm.Item = "SEPA"
                PaymentInstructionInformation4(0).CdtrSchmeId.Id.Item = PersonIdentification5
                'valores de DrctDbtTxInf
                Dim DrctDbtTxInf(dView.ToTable().Rows.Count) As DirectDebitTransactionInformation9
                Dim w As Integer = 0
                ' Each pass of ToTable() makes a fresh table from the current filter, so this loop
                ' sees only non-first receipts.
                For Each prow As DataRow In dView.ToTable().Rows
                    DrctDbtTxInf(w) = New DirectDebitTransactionInformation9
                    DrctDbtTxInf(w).PmtId = New PaymentIdentification1
                    ' The receipt number becomes the end-to-end id, which identifies the debit
                    ' back to this receipt.
                    DrctDbtTxInf(w).PmtId.EndToEndId = prow("NUMERO_RECIBO").ToString
                    DrctDbtTxInf(w).InstdAmt = New ActiveOrHistoricCurrencyAndAmount
                    DrctDbtTxInf(w).InstdAmt.Ccy = "EUR"
                    ' Each debit is the receipt amount plus the per-receipt fee. A 20.50 receipt
                    ' with a 1.5 fee is sent as 22.00.
                    DrctDbtTxInf(w).InstdAmt.Value = Format(prow("IMPORTE") + impG, "F")
                    DrctDbtTxInf(w).ChrgBr = ChargeBearerType1Code.SLEV

                    DrctDbtTxInf(w).DrctDbtTx = New DirectDebitTransaction6
                    DrctDbtTxInf(w).DrctDbtTx.MndtRltdInf = New MandateRelatedInformation6
                    'Parece que el EU ha creado un incremento de riesgo en la tarea ID: 541	“Validación inicial de reglas de negocio en cuanto a campos obligatorios”, 		
                    'de la cadena de procesamiento en el envío de adeudos SEPA B2B. Para ello se ha creado un campo adicional 		
                    'en el ‘dataset’ de la operación denominado “Identification Sequence”. 		
                    'Por tanto, toda la identificación de adeudos en el SICH que lleva comprendida la “primitiva” (letras que identifican el tipo de adeudo de operación no 		
                    'AAAAMMDD) actualmente no va a poder utilizarse. 		
                    'En consecuencia, se van a utilizar ‘solo’ los 35 dígitos que indican el nº de adherente seguido de la fecha de mandato. 		
                    'Para el tipo de operación Andorrano SEPA hay un campo adicional de control que no ha podido ser integrado en la columna “Identification sequence” 		
                    'debido a que se va a añadir en el bloque “MndtRltdInf” del xml. Además, el campo varía en la forma de identificar los “Mandatos de CORE” 		
                    'respecto de los de tipo “B2B”
                    Dim IdentificadoSEPA As String = ""
                    ' A mandate id stored on the receipt wins. If the receipt's id is blank, the
                    ' client's id is used only when IdentificadorSEPAClinte is set.
                    If prow("IdentificadoSEPARecibo").ToString.Trim <> "" Then
                        ' A receipt id whose first character is NUL is ignored. IdentificadoSEPA
                        ' stays empty, and a format-based id is generated below instead.
                        If Asc(prow("IdentificadoSEPARecibo").ToString(0)) <> 0 Then
                            IdentificadoSEPA = prow("IdentificadoSEPARecibo").ToString
                        End If
                    Else
                        If IdentificadorSEPAClinte Then
                            IdentificadoSEPA = prow("IdentificadoSEPAAbonado").ToString
                        End If
                    End If
                    ' A generated id is used only when no stored one was found. Any Mandatario
                    ' value other than CF, CU or CL leaves it empty.
                    If IdentificadoSEPA = "" Then
                        ' CF is the client code padded to 10 digits, plus the bank-change date as
                        ' ddMMyyyy, padded with spaces to 35. Client 1234 changed 15/03/2021 gives
                        ' "000000123415032021" plus 17 spaces. Without a date, the fixed string in
                        ' the next line is used instead.
                        If Mandatario = "CF" Then
                            Dim sFechaModiBanco As String = prow("FechaModificacionBanco").ToString
                            If sFechaModiBanco = "" Then
                                sFechaModiBanco = "01072009"
                            Else
                                sFechaModiBanco = Date.Parse(prow("FechaModificacionBanco")).ToString("ddMMyyyy")
                            End If
                            IdentificadoSEPA = (prow("CodigoAbonado").ToString.PadLeft(10, "0") & sFechaModiBanco).PadRight(35)
                        ElseIf Mandatario = "CU" Then
                            ' CU uses characters 3 to 6 of the CUPS, then 8 characters that end at
                            ' the last pair of adjacent digits, then the bank-change date or eight
                            ' zeros.
                            Dim strTiUs As String = prow("CUPS").ToString.Substring(2, 4)
                            Dim longitud As Integer = prow("CUPS").ToString.Length
                            Dim posNumero As Integer
                            Dim j As Integer

                            ' Scans backwards for the rightmost position j whose two preceding
                            ' characters are both digits. In "ES1234567890123456AB", "B" and "A"
                            ' fail and j = 18 matches on "56".
                            For j = longitud To 0 Step -1
                                If Integer.TryParse(prow("CUPS").ToString()(j - 1), posNumero) Then
                                    If Integer.TryParse(prow("CUPS").ToString()(j - 2), posNumero) Then
                                        posNumero = j
                                        Exit For
                                    End If
                                End If
                            Next

                            ' Takes the 8 characters ending before posNumero. In the example that
                            ' is indices 10 to 17, "90123456".
                            Dim strNumCups As String = prow("CUPS").ToString.Substring(posNumero - 8, 8)
                            Dim strFechaModiBanco As String = ""
                            If prow("FechaModificacionBanco").ToString <> "" Then
                                strFechaModiBanco = Date.Parse(prow("FechaModificacionBanco")).ToString("ddMMyyyy")
                            Else
                                strFechaModiBanco = "00000000"
                            End If

                            ' In the example with no bank date, this gives "1234" + "90123456" +
                            ' "00000000", then spaces to 35 characters.
                            IdentificadoSEPA = strTiUs & strNumCups & strFechaModiBanco
                            IdentificadoSEPA = IdentificadoSEPA.PadRight(35)
                        ElseIf Mandatario = "CL" Then
                            ' CL is just the client code padded to 12 digits, then spaces to 35.
                            ' Client 1234 gives "000000001234" plus 23 spaces.
                            IdentificadoSEPA = prow("CodigoAbonado").ToString.PadLeft(12, "0").PadRight(35)
                        End If
                    End If
                    ' Whatever id was found or built is written as is, empty or padded.
                    DrctDbtTxInf(w).DrctDbtTx.MndtRltdInf.MndtId = IdentificadoSEPA
                    DrctDbtTxInf(w).DrctDbtTx.MndtRltdInf.DtOfSgntrSpecified = True
                    ' The mandate signature date is the client's FechaFirmaCore when present,
                    ' otherwise the invoice date. Either is converted from its text.
                    If prow("FechaFirmaCore") IsNot DBNull.Value Then
                        DrctDbtTxInf(w).DrctDbtTx.MndtRltdInf.DtOfSgntr = prow("FechaFirmaCore").ToString()
                    Else
                        DrctDbtTxInf(w).DrctDbtTx.MndtRltdInf.DtOfSgntr = prow("FECHA_FACTURA").ToString()
                    End If

                    DrctDbtTxInf(w).DbtrAgt = New BranchAndFinancialInstitutionIdentification4
                    DrctDbtTxInf(w).DbtrAgt.FinInstnId = New FinancialInstitutionIdentification7
                    ' The debtor's BIC is used when the query found one. Otherwise BIC is cleared,
                    ' and an alternative identifier may be sent in Othr instead.
                    If prow("CodigoBIC").ToString <> "" Then
                        DrctDbtTxInf(w).DbtrAgt.FinInstnId.BIC = prow("CodigoBIC").ToString
                    Else
                        DrctDbtTxInf(w).DbtrAgt.FinInstnId.BIC = Nothing
                        ' The alternative applies only when the remitting bank account has
                        ' BicAlternativo "1" and a non-empty ValorBicAlternativo. Otherwise the
                        ' debtor agent carries no identifier.
                        If dtRemesa(0).Item("BicAlternativo").ToString = "1" Then
                            If dtRemesa(0).Item("ValorBicAlternativo").ToString <> "" Then
                                DrctDbtTxInf(w).DbtrAgt.FinInstnId.Othr = New GenericFinancialIdentification1
                                DrctDbtTxInf(w).DbtrAgt.FinInstnId.Othr.Id = dtRemesa(0).Item("ValorBicAlternativo").ToString
                            End If
                        End If
                    End If

                    DrctDbtTxInf(w).Dbtr = New PartyIdentification32
                    Dim ClienteNombre As String = ""
                    ' Under "D" the name already resolved by the query is used, whether the
                    ' client's or the distributor's.
                    If Datos.CoD = "D" Then
                        ClienteNombre = prow("NombreAbonado").ToString
                    Else
                        ' existeAbonado is 0 when no Abonados row matched, so the TablaClientes
                        ' name is used. Otherwise the payer name wins over the holder name.
                        If prow("existeAbonado") = 0 Then
                            ClienteNombre = prow("nombreRaz").ToString
                        Else
                            If prow("nombrePagador").ToString.Trim <> "" Then
                                ClienteNombre = prow("nombrePagador").ToString
                            Else
                                ClienteNombre = prow("nombreTitular").ToString
                            End If
                            ' With the billing-data box checked, a non-blank billing name
                            ' overrides both payer and holder.
                            If chkDatosFacturacion.Checked Then
                                If prow("nombreFactu").ToString.Trim <> "" Then
                                    ClienteNombre = prow("nombreFactu").ToString
                                End If
                            End If
                        End If
                    End If
                    ' The chosen name passes through the same QuitarNoValido filter as the company
                    ' name.
                    DrctDbtTxInf(w).Dbtr.Nm = Datos.QuitarNoValido(ClienteNombre)
                    DrctDbtTxInf(w).DbtrAcct = New CashAccount16
                    DrctDbtTxInf(w).DbtrAcct.Id = New AccountIdentification4Choice
                    ' The debtor IBAN is the one the query resolved, which already passed the
                    ' presence and length checks.
                    DrctDbtTxInf(w).DbtrAcct.Id.Item = prow("IBAN").ToString

                    DrctDbtTxInf(w).RmtInf = New RemittanceInformation5
                    Dim Ustrd(0) As String
                    ' Free-text remittance information per mode. For "C", a configured
                    ' Datos.textoremesaxml replaces the fixed invoice text.
                    If Datos.CoD = "G" Then
                        Ustrd(0) = "Factura Gas numero " & prow("NUMERO_RECIBO").ToString
                    ElseIf Datos.CoD = "C" Then
                        If Datos.textoremesaxml <> "" Then
                            Ustrd(0) = Datos.textoremesaxml & " numero " & prow("NUMERO_RECIBO").ToString
                        Else
                            ' The company flag is queried again for every receipt. When it is 1,
                            ' the supply street and city are appended to the text.
                            If DireccionSuministroSEPA() = 1 Then
                                Ustrd(0) = "Factura Energia Electrica numero " & prow("NUMERO_RECIBO").ToString & " Dirección:" & prow("domicilio").ToString & " " & prow("Texto-ciudad").ToString
                            Else
                                Ustrd(0) = "Factura Energia Electrica numero " & prow("NUMERO_RECIBO").ToString
                            End If
                        End If
                    Else
                        Ustrd(0) = "Factura Energia Electrica numero " & prow("NUMERO_RECIBO").ToString
                    End If
                    DrctDbtTxInf(w).RmtInf.Ustrd = Ustrd
                    w = w + 1
                    ' The bar counts receipts done in this batch.
                    pbr.Value = w
                Next
                ' Attaches the filled transactions to the recurring batch.
                PaymentInstructionInformation4(0).DrctDbtTxInf = DrctDbtTxInf
            End If

            ' Codes of clients debited in the first-debit batch. Their flags are updated only
            ' after validation, per the comment in the loop.
            Dim abonadosFirst As New System.Collections.Generic.List(Of Object)
            If primeros Then
                ' Switches the shared view back to first receipts, since it was last left on the
                ' recurring filter.
                dView.RowFilter = "First = 'S'"
                Dim indexF As Integer = 0
                ' The first-debit batch takes slot 1 when a recurring batch exists, else slot 0,
                ' matching the array size chosen earlier.
                If r Then
                    indexF = 1
                End If
                If dView.Count > 0 Then
                    PaymentInstructionInformation4(indexF) = New PaymentInstructionInformation4
                    ' The suffix "F" keeps this batch's id distinct from the recurring batch's
                    ' bare remittance code.
                    PaymentInstructionInformation4(indexF).PmtInfId = dView(0)("CODIGO_REMESA").ToString & "F"
                    PaymentInstructionInformation4(indexF).PmtMtd = PaymentMethod2Code.DD
                    PaymentInstructionInformation4(indexF).BtchBookg = False
                    PaymentInstructionInformation4(indexF).NbOfTxs = dView.Count

                    PaymentInstructionInformation4(indexF).CtrlSumSpecified = True
                    Dim suma2 = dView.ToTable().Compute("SUM(IMPORTE)", "")
                    PaymentInstructionInformation4(indexF).CtrlSum = Format(suma2 + (impG * dView.ToTable().Rows.Count), "F")

                    PaymentInstructionInformation4(indexF).PmtTpInf = New PaymentTypeInformation20
                    PaymentInstructionInformation4(indexF).PmtTpInf.SvcLvl = New ServiceLevel8Choice
                    PaymentInstructionInformation4(indexF).PmtTpInf.SvcLvl.ItemElementName = ItemChoiceType4.Cd
                    PaymentInstructionInformation4(indexF).PmtTpInf.SvcLvl.Item = "SEPA"
                    PaymentInstructionInformation4(indexF).PmtTpInf.LclInstrm = New LocalInstrument2Choice
                    PaymentInstructionInformation4(indexF).PmtTpInf.LclInstrm.ItemElementName = ItemChoiceType5.Cd
                    PaymentInstructionInformation4(indexF).PmtTpInf.LclInstrm.Item = cmbCORE.Text
                    PaymentInstructionInformation4(indexF).PmtTpInf.SeqTpSpecified = True
                    ' FRST marks these debits as the first collection under their mandates.
                    ' Everything else matches the recurring block.
                    PaymentInstructionInformation4(indexF).PmtTpInf.SeqTp = SequenceType1Code.FRST
                    PaymentInstructionInformation4(indexF).ReqdColltnDt = dtpFechaCargo.Text

                    PaymentInstructionInformation4(indexF).Cdtr = New PartyIdentification32
                    PaymentInstructionInformation4(indexF).Cdtr.Nm = Datos.QuitarNoValido(Datos.NombreEmpresa)
                    PaymentInstructionInformation4(indexF).Cdtr.PstlAdr = New PostalAddress6
                    PaymentInstructionInformation4(indexF).Cdtr.PstlAdr.Ctry = "ES"
                    Dim strAdr(0) As String
                    strAdr(0) = Datos.QuitarNoValido(DireccionEmpresa)
                    If strAdr(0).Length > 70 Then
                        strAdr(0) = strAdr(0).Substring(0, 70)
                    End If
                    If strAdr(0).Length > 0 Then
                        strAdr(0) = strAdr(0)
                        PaymentInstructionInformation4(indexF).Cdtr.PstlAdr.AdrLine = strAdr
                    End If

                    PaymentInstructionInformation4(indexF).CdtrAcct = New CashAccount16
                    PaymentInstructionInformation4(indexF).CdtrAcct.Id = New AccountIdentification4Choice
                    PaymentInstructionInformation4(indexF).CdtrAcct.Id.Item = dtRemesa(0).Item("IBANCuentaPrincipal").ToString
                    PaymentInstructionInformation4(indexF).CdtrAgt = New BranchAndFinancialInstitutionIdentification4
                    PaymentInstructionInformation4(indexF).CdtrAgt.FinInstnId = New FinancialInstitutionIdentification7
                    PaymentInstructionInformation4(indexF).CdtrAgt.FinInstnId.BIC = dtRemesa(0).Item("BIC").ToString
                    PaymentInstructionInformation4(indexF).ChrgBr = ChargeBearerType1Code.SLEV
                    PaymentInstructionInformation4(indexF).CdtrSchmeId = New PartyIdentification32
                    PaymentInstructionInformation4(indexF).CdtrSchmeId.Id = New Party6Choice
                    Dim PersonIdentification5 As New PersonIdentification5
                    ReDim PersonIdentification5.Othr(0)
                    PersonIdentification5.Othr(0) = New GenericPersonIdentification1
                    PersonIdentification5.Othr(0).Id = txtCodigoPresentador.Text
                    PersonIdentification5.Othr(0).SchmeNm = New PersonIdentificationSchemeName1Choice
                    Dim ProtryChoice As ItemChoiceType1 = ItemChoiceType1.Prtry
                    PersonIdentification5.Othr(0).SchmeNm.ItemElementName = ProtryChoice
                    PersonIdentification5.Othr(0).SchmeNm.Item = "SEPA"
                    PaymentInstructionInformation4(indexF).CdtrSchmeId.Id.Item = PersonIdentification5
                    'valores de DrctDbtTxInf
                    Dim DrctDbtTxInf(dView.Count) As DirectDebitTransactionInformation9
                    Dim w As Integer = 0
                    ' The mandate id, signature date, BIC and name rules below repeat those of the
                    ' recurring batch.
                    For Each prow As DataRow In dView.ToTable().Rows
                        DrctDbtTxInf(w) = New DirectDebitTransactionInformation9
                        DrctDbtTxInf(w).PmtId = New PaymentIdentification1
                        DrctDbtTxInf(w).PmtId.EndToEndId = prow("NUMERO_RECIBO").ToString
                        DrctDbtTxInf(w).InstdAmt = New ActiveOrHistoricCurrencyAndAmount
                        DrctDbtTxInf(w).InstdAmt.Ccy = "EUR"
                        DrctDbtTxInf(w).InstdAmt.Value = Format(prow("IMPORTE") + impG, "F")
                        DrctDbtTxInf(w).ChrgBr = ChargeBearerType1Code.SLEV

                        DrctDbtTxInf(w).DrctDbtTx = New DirectDebitTransaction6
                        DrctDbtTxInf(w).DrctDbtTx.MndtRltdInf = New MandateRelatedInformation6
                        Dim IdentificadorSepa As String = ""
                        If prow("IdentificadoSEPARecibo").ToString.Trim <> "" Then
                            If Asc(prow("IdentificadoSEPARecibo").ToString(0)) <> 0 Then
                                IdentificadorSepa = prow("IdentificadoSEPARecibo").ToString
                            End If
                        Else
                            If IdentificadorSEPAClinte Then
                                IdentificadorSepa = prow("IdentificadoSEPAAbonado").ToString
                            End If
                        End If
                        If IdentificadorSepa = "" Then
                            If Mandatario = "CF" Then
                                Dim sFechaModiBanco As String = prow("FechaModificacionBanco").ToString
                                If sFechaModiBanco = "" Then
                                    sFechaModiBanco = "01072009"
                                Else
                                    sFechaModiBanco = Date.Parse(prow("FechaModificacionBanco")).ToString("ddMMyyyy")
                                End If
                                IdentificadorSepa = (prow("CodigoAbonado").ToString.PadLeft(10, "0") & sFechaModiBanco).PadRight(35)
                            ElseIf Mandatario = "CU" Then
                                Dim strTiUs As String = prow("CUPS").ToString.Substring(2, 4)
                                Dim longitud As Integer = prow("CUPS").ToString.Length
                                Dim posNumero As Integer
                                Dim j As Integer

                                For j = longitud To 0 Step -1
                                    If Integer.TryParse(prow("CUPS").ToString()(j - 1), posNumero) Then
                                        If Integer.TryParse(prow("CUPS").ToString()(j - 2), posNumero) Then
                                            posNumero = j
                                            Exit For
                                        End If
                                    End If
                                Next

                                Dim strNumCups As String = prow("CUPS").ToString.Substring(posNumero - 8, 8)
                                Dim strFechaModiBanco As String = ""
                                If prow("FechaModificacionBanco").ToString <> "" Then
                                    strFechaModiBanco = Date.Parse(prow("FechaModificacionBanco")).ToString("ddMMyyyy")
                                Else
                                    strFechaModiBanco = "00000000"
                                End If

                                IdentificadorSepa = strTiUs & strNumCups & strFechaModiBanco
                                IdentificadorSepa = IdentificadorSepa.PadRight(35)
                            ElseIf Mandatario = "CL" Then
                                IdentificadorSepa = prow("CodigoAbonado").ToString.PadLeft(12, "0").PadRight(35)
                            End If
                        End If
                        DrctDbtTxInf(w).DrctDbtTx.MndtRltdInf.MndtId = IdentificadorSepa

                        DrctDbtTxInf(w).DrctDbtTx.MndtRltdInf.DtOfSgntrSpecified = True
                        If prow("FechaFirmaCore") IsNot DBNull.Value Then
                            DrctDbtTxInf(w).DrctDbtTx.MndtRltdInf.DtOfSgntr = prow("FechaFirmaCore").ToString()
                        Else
                            DrctDbtTxInf(w).DrctDbtTx.MndtRltdInf.DtOfSgntr = prow("FECHA_FACTURA").ToString()
                        End If

                        ' Only in this batch, and only with GuardarIbanAnterior = 1 and a
                        ' non-empty IbanAnterior, is the mandate flagged as amended. The previous
                        ' IBAN is sent as the original debtor account.
                        If GuardarIbanAnterior = 1 Then
                            If prow("IbanAnterior") IsNot DBNull.Value Then
                                If prow("IbanAnterior").ToString <> "" Then
                                    DrctDbtTxInf(w).DrctDbtTx.MndtRltdInf.AmdmntIndSpecified = True
                                    DrctDbtTxInf(w).DrctDbtTx.MndtRltdInf.AmdmntInd = True
                                    DrctDbtTxInf(w).DrctDbtTx.MndtRltdInf.AmdmntInfDtls = New AmendmentInformationDetails6
                                    DrctDbtTxInf(w).DrctDbtTx.MndtRltdInf.AmdmntInfDtls.OrgnlDbtrAcct = New CashAccount16
                                    DrctDbtTxInf(w).DrctDbtTx.MndtRltdInf.AmdmntInfDtls.OrgnlDbtrAcct.Id = New AccountIdentification4Choice
                                    DrctDbtTxInf(w).DrctDbtTx.MndtRltdInf.AmdmntInfDtls.OrgnlDbtrAcct.Id.Item = prow("IbanAnterior").ToString
                                End If
                            End If
                        End If

                        DrctDbtTxInf(w).DbtrAgt = New BranchAndFinancialInstitutionIdentification4
                        DrctDbtTxInf(w).DbtrAgt.FinInstnId = New FinancialInstitutionIdentification7
                        If prow("CodigoBIC").ToString <> "" Then
                            DrctDbtTxInf(w).DbtrAgt.FinInstnId.BIC = prow("CodigoBIC").ToString
                        Else
                            DrctDbtTxInf(w).DbtrAgt.FinInstnId.BIC = Nothing
                            If dtRemesa(0).Item("BicAlternativo").ToString = "1" Then
                                If dtRemesa(0).Item("ValorBicAlternativo").ToString <> "" Then
                                    DrctDbtTxInf(w).DbtrAgt.FinInstnId.Othr = New GenericFinancialIdentification1
                                    DrctDbtTxInf(w).DbtrAgt.FinInstnId.Othr.Id = dtRemesa(0).Item("ValorBicAlternativo").ToString
                                End If
                            End If
                        End If

                        DrctDbtTxInf(w).Dbtr = New PartyIdentification32
                        Dim ClienteNombre As String = ""
                        If Datos.CoD = "D" Then
                            ClienteNombre = prow("NombreAbonado").ToString
                        Else
                            If prow("existeAbonado") = 0 Then
                                ClienteNombre = prow("nombreRaz").ToString
                            Else
                                If prow("nombrePagador").ToString.Trim <> "" Then
                                    ClienteNombre = prow("nombrePagador").ToString
                                Else
                                    ClienteNombre = prow("nombreTitular").ToString
                                End If
                                If chkDatosFacturacion.Checked Then
                                    If prow("nombreFactu").ToString.Trim <> "" Then
                                        ClienteNombre = prow("nombreFactu").ToString
                                    End If
                                End If
                            End If
                        End If
                        DrctDbtTxInf(w).Dbtr.Nm = Datos.QuitarNoValido(ClienteNombre)

                        DrctDbtTxInf(w).DbtrAcct = New CashAccount16
                        DrctDbtTxInf(w).DbtrAcct.Id = New AccountIdentification4Choice
                        DrctDbtTxInf(w).DbtrAcct.Id.Item = prow("IBAN").ToString

                        DrctDbtTxInf(w).RmtInf = New RemittanceInformation5
                        Dim Ustrd(0) As String
                        If Datos.CoD = "G" Then
                            Ustrd(0) = "Factura Gas numero " & prow("NUMERO_RECIBO").ToString
                        ElseIf Datos.CoD = "C" Then
                            If Datos.textoremesaxml <> "" Then
                                Ustrd(0) = Datos.textoremesaxml & " numero " & prow("NUMERO_RECIBO").ToString
                            Else
                                ' The "C" text here has no supply-address variant, unlike the
                                ' recurring batch.
                                Ustrd(0) = "Factura Energia Electrica numero " & prow("NUMERO_RECIBO").ToString
                            End If
                        Else
                            Ustrd(0) = "Factura Energia Electrica numero " & prow("NUMERO_RECIBO").ToString
                        End If
                        DrctDbtTxInf(w).RmtInf.Ustrd = Ustrd
                        ' Records the client so its First flag is cleared only after the file
                        ' passes validation.
                        abonadosFirst.Add(prow("CodigoAbonado"))
                        w = w + 1
                        Me.pbr.Value = w
                    Next
                    PaymentInstructionInformation4(indexF).DrctDbtTxInf = DrctDbtTxInf
                End If
            End If

            ' One or two payment blocks, recurring first when both exist.
            CstmrDrctDbInitn.PmtInf = PaymentInstructionInformation4
            'realizar xml
            Dim docC1 As New Document
            docC1.CstmrDrctDbtInitn = CstmrDrctDbInitn
            ' The file name holds the remittance code and today's date as ddMMyyyy. A second run
            ' for the same remittance on the same day writes to the same path.
            Dim strRuta As String = Datos.AppPath(True) & "FicherosSEPA\" & "Adeudos_" & txtRemesa.Text & "-" & Format(Now, "ddMMyyyy") & ".xml"
            ' A StreamWriter created from a path replaces any existing file of that name.
            Dim xSerial As New System.IO.StreamWriter(strRuta)
            Dim xRec As New System.Xml.Serialization.XmlSerializer(docC1.GetType)
            ' XmlSerializer writes the Document wrapper, so the customer direct-debit element sits
            ' under its root.
            xRec.Serialize(xSerial, docC1)
            xSerial.Close()

            'validar schema del fichero generado
            If validarXML(strRuta) Then
                ' The remittance is marked as done only when the file passed the schema check. A
                ' failing file stays on disk, but nothing in the database changes.
                Dim sqlR As New SqlClient.SqlCommand("Update remesa set SITUACION_REMESADO = 'DISCO CREADO' where CODIGO_EMPRESA = @Empresa and CODIGO_REMESA=@Remesa",
                                                 Datos.db)
                sqlR.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                sqlR.Parameters.AddWithValue("@Remesa", txtRemesa.Text)
                sqlR.ExecuteNonQuery()
                ' After a valid file, each first-debit client has First set to 'N', so later
                ' remittances send them as recurring.
                For Each abonado As Object In abonadosFirst
                    Dim sqlA As New SqlClient.SqlCommand("Update Abonados set First = 'N' where EMPRESA = @Empresa and CodAbonado=@Abonado",
                                                        Datos.db)
                    sqlA.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                    sqlA.Parameters.AddWithValue("@Abonado", abonado)
                    sqlA.ExecuteNonQuery()
                Next
                ' The on-screen status shows the new state without reloading the remittance.
                txtSituacion.Text = "DISCO CREADO"

                MessageBox.Show("Fichero creado correctamente." & vbCrLf & "Ruta: " & strRuta & "", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If

            ' The bar is hidden and reset on both the valid and the invalid path.
            pbr.Visible = False
            pbr.Value = 0
        Catch ex As Exception
            ' Any exception during the query, building or writing steps ends here with its
            ' message, and the remaining steps are skipped.
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False on the first schema event, warnings included because ReportValidationWarnings
    ''' is set. It also returns False on any exception, such as a missing file or schema, after
    ''' showing its message. Returns True only if the whole file was read without events.
    ''' </summary>
    Private Function validarXML(fichero As String) As Boolean
        ' The shared fields are reset so a result from an earlier file cannot leak into this one.
        errorValidacion = False
        filaError = 1
        textoError = ""

        Dim settings As New XmlReaderSettings
        ' The schema file is read from the application folder's FicherosXSD subfolder. If it is
        ' missing, XmlReader.Create throws before the Try block.
        Dim ruta As String = Path.Combine(Datos.AppPath(True) & "FicherosXSD\" & "pain.008.001.02.xsd")
        Using schemaReader As XmlReader = XmlReader.Create(ruta)
            ' Passing Nothing for the namespace makes the schema set use the schema's own target
            ' namespace.
            settings.Schemas.Add(Nothing, schemaReader)
        End Using

        ' Set various settings.
        settings.ValidationType = ValidationType.Schema
        settings.ValidationFlags = XmlSchemaValidationFlags.ReportValidationWarnings
        ' The handler runs during reader.Read() for each schema error or warning, and sets
        ' errorValidacion.
        AddHandler settings.ValidationEventHandler, AddressOf settings_ValidationEventHandler

        ' If you do not want any whitespace in the XML reader.
        settings.IgnoreWhitespace = True

        ' If you do not want any comments in the XML reader.
        settings.IgnoreComments = True

        ' Create the XmlReader object.
        Try
            ' Path.Combine with a single argument returns the path unchanged.
            Dim xmlOMT As String = Path.Combine(fichero)
            Using reader As XmlReader = XmlReader.Create(xmlOMT, settings)
                ' Read the file.
                While reader.Read()
                    ' The flag is checked after each Read call, so reading stops at the first node
                    ' read after an event.
                    If errorValidacion Then
                        Return False
                    End If
                    ' Counts nodes rather than text lines, because whitespace and comments are
                    ' skipped.
                    filaError += 1
                    ' Keeps the current node's value so the handler can show it on the next event.
                    textoError = reader.Value
                End While
            End Using
        Catch ex As Exception
            ' Covers failures while opening or reading the generated file, for example malformed
            ' XML.
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Called by the validating reader. It flags the error and shows one message per event.
    ''' </summary>
    Public Sub settings_ValidationEventHandler(sender As Object, e As System.Xml.Schema.ValidationEventArgs)
        errorValidacion = True
        Dim xmlException As XmlSchemaValidationException = e.Exception
        ' Prefers the inner exception's message when the schema exception wraps one, otherwise
        ' uses the event's own message.
        Dim detalle As String = If(xmlException IsNot Nothing AndAlso xmlException.InnerException IsNot Nothing, xmlException.InnerException.Message, e.Message)
        ' sender is the validating XmlReader, so its Name, resolved at run time, is the node being
        ' read when the event fired.
        MessageBox.Show("Hubo una incidencia en la generación del fichero, cerca de la etiqueta " & sender.Name & "." & vbCrLf &
                         vbCrLf & detalle & vbCrLf &
                         vbCrLf & "Valor: " & textoError, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
    End Sub

    ''' <summary>
    ''' Writes one audit row. Any error is swallowed, so logging never stops the caller.
    ''' </summary>
    Sub ProceLog(numProceso As Integer, Optional doc As String = "0", Optional Cli As Long = 0, Optional ant As Double = 0, Optional nue As Double = 0)
        On Error GoTo L0

        ' Values are inserted in column order. The date is a dd/MM/yyyy string and the time is
        ' HHmmss as a bare number, so 09:30:15 is stored as 93015. In ant and nue, commas become
        ' dots, so 12,5 is written as 12.5.
        Dim cmdLog As New SqlClient.SqlCommand("INSERT INTO LOGSISTEMA VALUES (@Empresa,@Usuario,'" & Format(Now, "dd/MM/yyyy") _
                                                  & "'," & Format(Now, "HHmmss") & "," & numProceso & ",'P',@Doc," & Replace(ant, ",", ".") _
                                                  & "," & Replace(nue, ",", ".") & "," & Cli & ")", Datos.db)
        ' The company and user codes are trimmed and passed as text parameters.
        cmdLog.Parameters.AddWithValue("@Empresa", Trim(Datos.CodigoEmpresa))
        cmdLog.Parameters.AddWithValue("@Usuario", Trim(Datos.CodigoUsuario))
        ' A Nothing document is stored as an empty string.
        cmdLog.Parameters.AddWithValue("@Doc", If(doc, ""))
        cmdLog.ExecuteNonQuery()
        Exit Sub
' Resume Next skips the failing statement and carries on, without any message.
L0:
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies the chosen remittance's data into the form's fields, which generation then reads
    ''' back, and hides the grid.
    ''' </summary>
    Private Sub GridRemesas_DoubleClick(sender As Object, e As EventArgs) Handles GridRemesas.DoubleClick
        Try
            ' With no remittances loaded, there is nothing to pick, so the grid is simply hidden.
            If (dtRemesas.Rows.Count = 0) Then
                GridRemesas.Visible = False
                Exit Sub
            End If

            ' Looks up the remittance whose code equals the text of the grid's first column.
            Dim dtRemesas2 As DataRow() = dtRemesas.Select("CODIGO_REMESA = " & GridRemesas.Columns(0).Text)
            If dtRemesas2.Count > 0 Then
                ' The bank account's own presenter code wins, and the company default from load is
                ' used only when it is blank.
                If Trim(dtRemesas2(0)("NormaSEPA").ToString) <> "" Then
                    txtCodigoPresentador.Text = dtRemesas2(0)("NormaSEPA").ToString
                Else
                    txtCodigoPresentador.Text = ParteIniciadora
                End If
                txtRemesa.Text = dtRemesas2(0)("CODIGO_REMESA").ToString
                txtSituacion.Text = dtRemesas2(0)("SITUACION_REMESADO").ToString
                ' The amount is shown with two decimals and a euro sign. The same value fills both
                ' amount boxes.
                txtImporte.Text = FormatNumber(dtRemesas2(0)("IMPORTE").ToString, 2) & "€"
                txtEntidad.Text = dtRemesas2(0)("CODIGO_BANCO_REMESADO").ToString
                txtNombreEntidad.Text = dtRemesas2(0)("nom-ent").ToString
                txtOficina.Text = dtRemesas2(0)("CODIGO_SUCURSAL_REMESADO").ToString
                txtNombreOficina.Text = dtRemesas2(0)("nom-agen").ToString
                txtIBAN.Text = dtRemesas2(0)("IBANCuentaPrincipal").ToString
                txtBIC.Text = dtRemesas2(0)("BIC").ToString
                txtIMPRecibos.Text = FormatNumber(dtRemesas2(0)("IMPORTE").ToString, 2) & "€"
                ' The receipt count shown here is the number of receipts in the remittance.
                Dim cmd As New SqlClient.SqlCommand("SELECT count(*) FROM Recibo WHERE Codigo_Empresa = @Empresa and Codigo_remesa = @Remesa", Datos.db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                cmd.Parameters.AddWithValue("@Remesa", dtRemesas2(0)("CODIGO_REMESA"))
                Dim oDaTamano As New SqlClient.SqlDataAdapter(cmd)
                Dim DtTamano As New DataTable
                ' No time limit for the count, as for the receipt query.
                cmd.CommandTimeout = 0
                oDaTamano.Fill(DtTamano)
                ' count(*) always returns one row, so the else branch is a fallback only.
                If (DtTamano.Rows.Count > 0) Then
                    txtNRecibos.Text = DtTamano.Rows(0)(0).ToString
                Else
                    txtNRecibos.Text = 0
                End If
            End If
            ' The grid is hidden even when no row matched the code.
            GridRemesas.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the remittance grid.
    ''' </summary>
    Private Sub btnBuscar_Click(sender As Object, e As EventArgs) Handles btnBuscar.Click
        If GridRemesas.Visible Then
            GridRemesas.Visible = False
        Else
            GridRemesas.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' On Enter, looks up the typed remittance code and fills the same fields as the grid
    ''' double-click.
    ''' </summary>
    Private Sub txtRemesa_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtRemesa.KeyPress
        If Asc(e.KeyChar) = 13 Then
            ' An empty box opens the grid. The lookup below then fails, and the grid stays open.
            If txtRemesa.Text = "" Then
                GridRemesas.Visible = True
            End If

            Dim codRemesa As Long
            ' Only a code that parses as a Long is searched, so text such as "12a" yields no rows
            ' instead of a bad filter.
            Dim dtRemesas2 As DataRow() = If(Long.TryParse(txtRemesa.Text, codRemesa), dtRemesas.Select("CODIGO_REMESA = " & codRemesa), New DataRow() {})
            If dtRemesas2.Count > 0 Then
                If Trim(dtRemesas2(0)("NormaSEPA").ToString) <> "" Then
                    txtCodigoPresentador.Text = dtRemesas2(0)("NormaSEPA").ToString
                Else
                    txtCodigoPresentador.Text = ParteIniciadora
                End If
                txtSituacion.Text = dtRemesas2(0)("SITUACION_REMESADO").ToString
                txtImporte.Text = FormatNumber(dtRemesas2(0)("IMPORTE").ToString, 2) & "€"
                txtEntidad.Text = dtRemesas2(0)("CODIGO_BANCO_REMESADO").ToString
                txtNombreEntidad.Text = dtRemesas2(0)("nom-ent").ToString
                txtOficina.Text = dtRemesas2(0)("CODIGO_SUCURSAL_REMESADO").ToString
                txtNombreOficina.Text = dtRemesas2(0)("nom-agen").ToString
                txtIBAN.Text = dtRemesas2(0)("IBANCuentaPrincipal").ToString
                txtBIC.Text = dtRemesas2(0)("BIC").ToString
                txtIMPRecibos.Text = FormatNumber(dtRemesas2(0)("IMPORTE").ToString, 2) & "€"
                Dim cmd As New SqlClient.SqlCommand("SELECT count(*) FROM Recibo WHERE Codigo_Empresa = @Empresa and Codigo_remesa = @Remesa", Datos.db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                cmd.Parameters.AddWithValue("@Remesa", dtRemesas2(0)("CODIGO_REMESA"))
                Dim oDaTamano As New SqlClient.SqlDataAdapter(cmd)
                Dim DtTamano As New DataTable
                oDaTamano.Fill(DtTamano)
                If (DtTamano.Rows.Count > 0) Then
                    txtNRecibos.Text = DtTamano.Rows(0)(0).ToString
                Else
                    txtNRecibos.Text = 0
                End If
            Else
                ' An unknown code is cleared and the grid opened, so generation cannot run on it.
                txtRemesa.Text = ""
                GridRemesas.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The info panel is shown only while the pointer is over the icon.
    ''' </summary>
    Private Sub imgInfo_MouseHover(sender As Object, e As EventArgs) Handles imgInfo.MouseHover
        pnlInfo.Visible = True
    End Sub

    Private Sub imgInfo_MouseLeave(sender As Object, e As EventArgs) Handles imgInfo.MouseLeave
        pnlInfo.Visible = False
    End Sub

    ''' <summary>
    ''' The fee box is cleared on every toggle, so a fee entered earlier never carries into
    ''' generation once the box is unchecked.
    ''' </summary>
    Private Sub chkGastos_CheckedChanged(sender As Object, e As EventArgs) Handles chkGastos.CheckedChanged
        If chkGastos.Checked Then
            txtGastos.Text = ""
            txtGastos.Visible = True
        Else
            txtGastos.Text = ""
            txtGastos.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Returns the company's DireccionSuministroSEPA setting. It gives 0 when there is no company
    ''' row or the value is null.
    ''' </summary>
    Function DireccionSuministroSEPA() As Long
        Try
            Dim cmd As New SqlClient.SqlCommand("Select DireccionSuministroSEPA from empresa where codigoempresa=@Empresa", Datos.db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa.Trim

            Dim da As New SqlClient.SqlDataAdapter(cmd)
            Dim dt As New DataTable

            da.Fill(dt)
            If dt.Rows.Count <> 0 Then
                If Not (dt.Rows.Item(0)("DireccionSuministroSEPA") Is DBNull.Value) Then
                    ' The stored value is converted to Long on return. Generation treats 1 as
                    ' "append the supply address".
                    Return dt.Rows.Item(0)("DireccionSuministroSEPA")
                Else
                    Return 0
                End If
            Else
                Return 0
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ' On error, the message is shown and "0" is converted to the Long 0, so the address is
            ' left out.
            Return "0"
        End Try
    End Function

End Class
