Imports WinSCP
Imports System.IO
Imports System.Xml
Imports ClosedXML.Excel
Imports IxveVex.RemesaXML
Partial Public Class frmCapturaDiscoBanco
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Captures a bank return file in four stages. It checks the form and reads the XML into a
    ''' DataSet. It stages one row per returned transaction in tmpDiscoDevolucion. For each staged
    ''' receipt it records the return, marks the receipt unpaid and builds its Impagados row with
    ''' expenses, commission and the planned letter and cut dates. It then writes a
    ''' DevolucionesControl summary, calls GrabarRemesa, offers a report and Excel file, and drops
    ''' the staging table. Every write goes straight to db with no transaction, so an exception part
    ''' way keeps the rows already written.
    ''' </summary>
    Private Sub btnCapturar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCapturar.Click
        Try
            ' The checks run in order and stop at the first failure, putting focus on the field
            ' concerned. The file box only has to be non-empty, because the file actually read is
            ' OpenFileDialog1.FileName.
            If txtFichero.Text = "" Then
                MessageBox.Show("Debe Seleccionar Fichero", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                txtFichero.Focus()
                Exit Sub
            End If
            If txtCodBanco.Text = "" Then
                MessageBox.Show("Debe Seleccionar un Banco", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                txtCodBanco.Focus()
                Exit Sub
            End If
            If txtCodSucursal.Text = "" Then
                MessageBox.Show("Debe Seleccionar una Sucursal", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                txtCodSucursal.Focus()
                Exit Sub
            End If
            ' The unpaid date must be present and parse as a date; it later becomes fecha_impagado
            ' and the starting point of the letter dates. dtpFecha supplies the return date
            ' written to DevolucionesRecibos, DevolucionesAutorizacion and the control row.
            If Trim(dtpFechaImpagado.Text) = "" Or IsDate(dtpFechaImpagado.Text) = False Then
                MessageBox.Show("La fecha debe tener valor.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                dtpFecha.Focus()
                Exit Sub
            End If
            ' A fixed expense and a percentage cannot be combined, because the expense step takes
            ' the fixed amount first and would never reach the percentage; leaving both empty
            ' gives zero expenses.
            If txtImporteFijo.Text <> "" And txtSImporte.Text <> "" Then
                MessageBox.Show("No puede Introducir Importe Fijo y % S/Importe", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                txtImporteFijo.Focus()
                txtImporteFijo.SelectionStart = 0
                txtImporteFijo.SelectionLength = Len(txtImporteFijo.Text)
                Exit Sub
            End If

            ' Cancelling here leaves the database untouched: nothing has been logged, created or
            ' read yet.
            If MessageBox.Show("¿Desea comenzar a leer los datos ahora?", "Welnerio", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            ' Bank and branch are overwritten by each receipt found while staging, so they end up
            ' holding the last matched receipt's values, or 0 when none matched. They select the
            ' commission and are passed to GrabarRemesa.
            Dim NumBanco As Integer = 0
            Dim NumSucu As Integer = 0

            ' ImporteSuma adds the returned amount, and ImporteComision the commission, of each
            ' receipt newly marked unpaid; receipts already unpaid or not found add nothing to
            ' either sum.
            Dim ImporteSuma As Double = 0
            Dim ImporteComision As Double = 0
            ' The log call runs before the file is opened, so it is made even when the file later
            ' turns out to hold no valid data.
            ProceLog(27, txtNRemesa.Text, CodigoUsuario, 0, 0)
            Dim ds As New DataSet
            ' Ignoring the DTD and clearing the resolver means the reader neither processes a
            ' DOCTYPE nor loads anything the file refers to.
            Dim xmlConfig As New XmlReaderSettings
            xmlConfig.DtdProcessing = DtdProcessing.Ignore
            xmlConfig.XmlResolver = Nothing
            Using xmlLector As XmlReader = XmlReader.Create(OpenFileDialog1.FileName, xmlConfig)
                ' ReadXml infers one table per repeated element and links parent and child rows
                ' through generated columns such as OrgnlPmtInfAndSts_Id, which the staging loop
                ' uses to find each group's transactions.
                ds.ReadXml(xmlLector)
            End Using
            ' The pain.002.001.03 schema is read from FicherosXSD under the application folder.
            ' Path.Combine with a single element returns that path unchanged. A missing file
            ' throws, which ends the capture through the outer Catch before anything is staged.
            ds.ReadXmlSchema(System.IO.Path.Combine(New String() {AppPath(True) + "FicherosXSD\pain.002.001.03.xsd"}))
            'FUNCIONALIDAD LECTURA DEVOLUCIONES DISCO 11 Y PROCESAR FACTURAS PARA PODER PONER EL IMPAGADO EN RECIBOS
            Dim cmdTmp As New SqlClient.SqlCommand
            cmdTmp.Connection = db
            ' Removes a staging table left by an earlier run that stopped before the final drop;
            ' the error raised when no such table exists is swallowed.
            Try
                cmdTmp.CommandText = "DROP TABLE tmpDISCOdevolucion"
                cmdTmp.ExecuteNonQuery()
            Catch

            End Try
            ' Staging table for this capture. The loops below fill the receipt data, the flags and
            ' Motivo, and the report step fills DNI, PoblacionCliente, NombreAgente, DesMotivo and
            ' TelefonoCliente. Orden holds the running transaction number.
            cmdTmp.CommandText = "create table tmpDiscoDevolucion ([CodAbonado] float, [NombreAbonado] nvarchar(50), [Cuenta] nvarchar(50), [Importe] float, [EXISTERECIBO] nvarchar(50), [EXISTEIMPAGADO] nvarchar(50), [FACTURA] nvarchar(50), FraAnuladaPor int,Motivo nvarchar(5),PoblacionCliente nvarchar(100),NombreAgente nvarchar(100),DesMotivo nvarchar(100),TelefonoCliente nvarchar(100), Remesa nvarchar(20), DNI nvarchar(12),Orden int not null )"
            cmdTmp.ExecuteNonQuery()

            ' The primary key on Orden lets the command builder generate the UPDATE that writes
            ' flag changes back to staged rows; without a key the builder cannot produce it.
            cmdTmp.CommandText = "ALTER TABLE [dbo].[tmpDiscoDevolucion] WITH NOCHECK ADD CONSTRAINT [PK_tmpDiscoDevolucion] PRIMARY KEY  CLUSTERED([orden])  ON [PRIMARY]"
            cmdTmp.ExecuteNonQuery()

            cmdTmp.CommandText = "delete from tmpdiscodevolucion"
            cmdTmp.ExecuteNonQuery()
            ' Filling from the empty table gives dtDisco its columns. The insert and update
            ' commands are taken from the builder here so the adapter holds them for every later
            ' Update.
            Dim dtDisco As New DataTable
            cmdTmp.CommandText = "Select * from tmpdiscodevolucion"
            Dim daDisco As New SqlClient.SqlDataAdapter(cmdTmp)
            Dim cbDisco As New SqlClient.SqlCommandBuilder(daDisco)
            daDisco.UpdateCommand = cbDisco.GetUpdateCommand()
            daDisco.InsertCommand = cbDisco.GetInsertCommand()
            daDisco.Fill(dtDisco)
            ' A file with no OrgnlPmtInfAndSts group ends here, and the staging table stays in the
            ' database until the next capture drops it.
            If ds.Tables.Contains("OrgnlPmtInfAndSts") = False Then
                MessageBox.Show("El fichero no contiene información válida.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            ' dtSerie holds the individual transactions. A file with groups but no TxInfAndSts
            ' elements leaves it Nothing, and the Select below then throws into the outer Catch.
            Dim dtOrigen As DataTable = ds.Tables("OrgnlPmtInfAndSts")
            Dim dtSerie As DataTable = ds.Tables("TxInfAndSts")
            Dim dr As DataRow
            ' ContSerie numbers the transactions across all groups in file order; it picks the
            ' reason row and becomes the staged row's Orden key.
            Dim ContSerie As Integer = 0
            For Each dr In dtOrigen.Rows
                Dim IdOrigen As String = dr("OrgnlPmtInfId").ToString
                Dim IdOrigen_OrgnlPmtInfAndSts As String = dr("OrgnlPmtInfAndSts_Id").ToString
                ' The generated relation id is numeric, so it is concatenated into the filter
                ' without quotes.
                Dim qq() As DataRow = dtSerie.Select("OrgnlPmtInfAndSts_Id = " & IdOrigen_OrgnlPmtInfAndSts)
                For Each dr1 In qq
                    ' The end-to-end id is taken as the receipt number. It is bound as Int below,
                    ' so a non-numeric id makes the Fill fail and ends the whole capture.
                    Dim FacturaId As String = dr1("OrgnlEndToEndId").ToString
                    Dim dtMotivos As DataTable = ds.Tables("Rsn")
                    ' The reason is the first column of the Rsn row with the same index as the
                    ' transaction. This holds only while the file has exactly one Rsn per
                    ' transaction, in the same order. For example, the third transaction overall,
                    ' with ContSerie 2, takes Rsn row 2.
                    Dim Motivo = dtMotivos.Rows(ContSerie)(0)
                    Dim ObjetoMotivo As Object
                    ObjetoMotivo = Motivo
                    ' Looks the receipt up by company and number only. The left join keeps the
                    ' receipt even when its client row is missing, leaving NombreAbonado empty.
                    Dim sql As String = " select RECIBO.*,Abonados.NombreAbonado from RECIBO " & _
                    " left join abonados on RECIBO.CODIGO_EMPRESA = Abonados.empresa and RECIBO.CODIGO_CLIENTE = Abonados.CodAbonado " & _
                    " where CODIGO_EMPRESA = @Empresa and NUMERO_RECIBO = @Factura"
                    Dim dtRec1 As New DataTable
                    Dim cmdRec1 As New SqlClient.SqlCommand(sql, db)
                    cmdRec1.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                    ' The string id is converted to Int by the parameter when the command runs,
                    ' not here.
                    cmdRec1.Parameters.Add("@Factura", SqlDbType.Int).Value = FacturaId
                    Dim daRec1 As New SqlClient.SqlDataAdapter(cmdRec1)
                    daRec1.Fill(dtRec1)
                    Dim drTmp As DataRow = dtDisco.NewRow
                    If dtRec1.Rows.Count > 0 Then
                        drTmp.Item("CodAbonado") = dtRec1.Rows(0).Item("CODIGO_CLIENTE").ToString
                        drTmp.Item("NombreAbonado") = dtRec1.Rows(0).Item("NombreAbonado").ToString
                        drTmp.Item("Cuenta") = dtRec1.Rows(0).Item("CLAVE_OFICIAL_BANCARIA").ToString
                        drTmp.Item("Importe") = dtRec1.Rows(0).Item("IMPORTE").ToString
                        drTmp.Item("EXISTERECIBO") = "SI"
                        drTmp.Item("EXISTEIMPAGADO") = "NO"
                        drTmp.Item("Factura") = FacturaId
                        drTmp.Item("FraAnuladaPor") = 0
                        drTmp.Item("Remesa") = dtRec1.Rows(0).Item("CODIGO_REMESA").ToString
                        drTmp.Item("Motivo") = ObjetoMotivo
                        ' IIf evaluates both branches and returns Object. An empty bank code gives
                        ' 0, and a text such as "0049" becomes 49 when assigned to the Integer;
                        ' the same applies to the branch code.
                        NumBanco = IIf(dtRec1.Rows(0).Item("CODIGO_BANCO_DOMICILIADO").ToString <> "", dtRec1.Rows(0).Item("CODIGO_BANCO_DOMICILIADO").ToString, 0)
                        NumSucu = IIf(dtRec1.Rows(0).Item("CODIGO_SUCURSAL_DOMICILIADO").ToString <> "", dtRec1.Rows(0).Item("CODIGO_SUCURSAL_DOMICILIADO").ToString, 0)
                    Else
                        drTmp.Item("EXISTERECIBO") = "NO"
                        drTmp.Item("EXISTEIMPAGADO") = "NO"
                        drTmp.Item("Factura") = FacturaId
                        drTmp.Item("FraAnuladaPor") = 0
                        drTmp.Item("Motivo") = ObjetoMotivo
                    End If
                    ' Each Update inserts just the row added before it, since rows already sent
                    ' are no longer marked as added. So every staged row exists in the table
                    ' before any receipt is processed.
                    drTmp.Item("orden") = ContSerie
                    dtDisco.Rows.Add(drTmp)
                    daDisco.Update(dtDisco)
                    ContSerie = ContSerie + 1
                Next
            Next

            ' The bar's maximum counts every staged row, but it advances only for rows with a
            ' receipt, so it may stop short when some numbers were not found.
            pbr.Maximum = dtDisco.Rows.Count
            pbr.Value = 0
            pbr.Visible = True
            ' The commission is looked up once, from the last matched receipt's bank and branch,
            ' and the same value is charged to every newly unpaid receipt.
            Dim Comision As Double = BuscarComision(NumBanco, NumSucu)
            Dim dtData As New DataTable
            Dim cmd1 As New SqlClient.SqlCommand
            cmd1.Connection = db
            cmd1.CommandTimeout = 0
            Dim dt1 As New DataTable
            Dim cmd2 As New SqlClient.SqlCommand
            cmd2.Connection = db
            cmd2.CommandTimeout = 0
            'Compruebo si el recibo en el que vamos está impagado.
            Dim dtImpa As New DataTable
            Dim cmdImpa As New SqlClient.SqlCommand
            cmdImpa.Connection = db
            ' The filter serves to load Impagados' columns so NewRow has them and the builder can
            ' generate the INSERT. The table is refilled before each new row, so each Update
            ' inserts only that row.
            cmdImpa.CommandText = "Select * from Impagados where codigo_Empresa=0"
            cmdImpa.CommandTimeout = 0
            Dim daImpa As New SqlClient.SqlDataAdapter(cmdImpa)
            Dim cbImpa As New SqlClient.SqlCommandBuilder(daImpa)
            daImpa.Fill(dtImpa)
            Dim NumFactura As Integer = 0
            Dim dtDevo As New DataTable
            Dim cmdDevo As New SqlClient.SqlCommand
            cmdDevo.Connection = db
            cmdDevo.CommandTimeout = 0


            'FUNCIONALIDAD FACTURAACION GASTOS DISCO 11
            Dim cmdDevoRec As New SqlClient.SqlCommand
            cmdDevoRec.Connection = db
            cmdDevoRec.CommandTimeout = 0
            ' Same pattern for DevolucionesRecibos: this adapter and its builder give the columns
            ' and the INSERT for one new return row per processed receipt.
            cmdDevoRec.CommandText = "Select * from DevolucionesRecibos where empresa=0"
            'FIN FUNCIONALIDAD
            Dim daDevo As New SqlClient.SqlDataAdapter(cmdDevoRec)
            Dim cbDevo As New SqlClient.SqlCommandBuilder(daDevo)
            daDevo.Fill(dtDevo)
            ' ContTotales adds every return recorded in DevolucionesRecibos, and ContTotales1 adds
            ' only receipts newly marked unpaid. With a new unpaid receipt of 100 and an already
            ' unpaid one of 50, the control row gets Importe 150, ImporteCuadrado 100 and
            ' ImportePendiente 50.
            Dim ContTotales As Double = 0.0
            Dim ContTotales1 As Double = 0.0
            For i2 = 0 To dtDisco.Rows.Count - 1
                ' Rows flagged NO while staging get no return row, no Impagados row and no
                ' progress step.
                If dtDisco.Rows(i2).Item("existerecibo") = "NO" Then
                    Continue For
                Else
                    Dim strSQL As Object
                    ' NumFactura is set here and reused by the authorization, ReciboGrafico and
                    ' expense-line queries below. A found receipt's staged number always passed
                    ' the Int lookup, so it is numeric on this path.
                    strSQL = "select * from RECIBO where codigo_empresa=" & CodigoEmpresa & " and codigo_cliente=" & dtDisco.Rows(i2).Item("codabonado") & " "
                    If Trim(dtDisco.Rows(i2).Item("Factura")) <> "" Then
                        If IsNumeric(dtDisco.Rows(i2).Item("Factura")) Then
                            NumFactura = dtDisco.Rows(i2).Item("Factura")
                            strSQL = strSQL & " AND NUMERO_RECIBO=" & NumFactura & ""
                        End If
                    End If
                    ' cmdRec, daRec, cbRec and dtRec are declared outside this method. The builder
                    ' on daRec is what lets the single Update at the end of the unpaid branch
                    ' write every change made to this receipt row.
                    cmdRec = New SqlClient.SqlCommand(strSQL, db)
                    cmdTmp.CommandTimeout = 0
                    daRec = New SqlClient.SqlDataAdapter(cmdRec)
                    cbRec = New SqlClient.SqlCommandBuilder(daRec)
                    dtRec = New DataTable
                    daRec.Fill(dtRec)
                    pbr.Value = pbr.Value + 1
                    'Compruebo si existe el recibo
                    If dtRec.Rows.Count = 0 Then
                        MsgBox("No se ha encontrado recibo del abonado " & dtDisco.Rows(i2).Item("codabonado"), MsgBoxStyle.Exclamation)
                        dtDisco.Rows(i2).Item("existerecibo") = "NO"
                        ' A fresh table per return holds only the row being added, so Update
                        ' inserts exactly that one row.
                        dtDevo = New DataTable
                        daDevo.Fill(dtDevo)
                        Dim drDevo As DataRow
                        drDevo = dtDevo.NewRow
                        drDevo.Item("Empresa") = CodigoEmpresa
                        drDevo.Item("NumeroRecibo") = dtDisco.Rows(i2).Item("Factura")
                        ' The return's Orden is one more than the highest already recorded for
                        ' that receipt number, so 3 after orders 1 and 2. With no earlier return,
                        ' MAX gives NULL, ExecuteScalar returns DBNull, and Orden starts at 1.
                        Dim Cmd12 As New SqlClient.SqlCommand("Select max(orden) as Maximo from DevolucionesRecibos where empresa=" & CodigoEmpresa & " and NumeroRecibo='" & dtDisco.Rows(i2).Item("Factura") & "'", db)
                        Dim objDevo As Object = Cmd12.ExecuteScalar
                        If IsDBNull(objDevo) = False Then
                            drDevo.Item("Orden") = objDevo + 1
                        Else
                            drDevo.Item("Orden") = 1
                        End If
                        ' CDate converts the date box text under the current culture.
                        drDevo.Item("Fecha") = CDate(dtpFecha.Text)
                        drDevo.Item("NumeroDevolucion") = txtNRemesa.Text
                        drDevo.Item("CodigoCliente") = dtDisco.Rows(i2).Item("codabonado").ToString
                        If IsDBNull(dtDisco.Rows(i2).Item("importe")) = False Then drDevo.Item("Importe") = dtDisco.Rows(i2).Item("importe") Else drDevo.Item("Importe") = 0
                        ContTotales = ContTotales + dtDisco.Rows(i2).Item("Importe")
                        drDevo.Item("NumeroFactura") = dtDisco.Rows(i2).Item("Factura")
                        drDevo.Item("Conformacion") = "N"
                        drDevo.Item("Contabilizado") = "N"
                        drDevo.Item("Gestor") = CodigoUsuario
                        dtDevo.Rows.Add(drDevo)
                        daDevo.Update(dtDevo)
                    Else
                        'Añado la tabla de devoluciones del impagado (autorización) y pongo autorización a No y devuelto improcedente a Si.
                        cmdDevo.CommandText = "Select * from DevolucionesAutorizacion where empresa=" & CodigoEmpresa & " and ReciboOrigen=" & NumFactura & ""
                        Dim dadevo1 As New SqlClient.SqlDataAdapter(cmdDevo)
                        Dim cbdevo1 As New SqlClient.SqlCommandBuilder(dadevo1)
                        Dim dt12 As New DataTable
                        dadevo1.Fill(dt12)
                        For Each dr0 As DataRow In dt12.Rows
                            dr0.Item("FechaImpagado") = CDate(dtpFecha.Text)
                            If IsDBNull(dr0.Item("FechaDevuelto")) Then
                                dr0.Item("Autorizacion") = "N"
                            Else
                                dr0.Item("DevueltoImprocedente") = "S"
                            End If
                        Next
                        dadevo1.Update(dt12)

                        'Saco el posible recibo grafico de abono que este anulando el recibo que entra por el disco. (no puede ser una liquidación).
                        If ChkNoComprobar.Checked = False Then
                            cmd2.CommandText = "Select AnuladaPorFra from ReciboGrafico where Empresa=" & CodigoEmpresa & " and CodAbonado=" & dtDisco.Rows(i2).Item("codabonado") & " and NumFactura=" & NumFactura & ""
                            Dim dagraf As New SqlClient.SqlDataAdapter(cmd2)
                            Dim cbgraf As New SqlClient.SqlCommandBuilder(dagraf)
                            dt1 = New DataTable
                            dagraf.Fill(dt1)
                            If dt1.Rows.Count > 0 Then
                                If IsDBNull(dt1.Rows(0).Item("AnuladaPorFra")) = False Then
                                    If Val(dt1.Rows(0).Item("AnuladaPorFra")) <> 0 Then
                                        dtDisco.Rows(i2).Item("FraAnuladaPor") = dt1.Rows(0).Item("AnuladaPorFra")
                                        MsgBox("La Factura " & dtRec.Rows(0).Item("numero_recibo") & " del cliente " & dtDisco.Rows(i2).Item("codabonado") & " ha sido anulada por la Factura negativa (Abono) Nº: " & dt1.Rows(0).Item("AnuladaPorFra") & ".", MsgBoxStyle.Exclamation)
                                    End If
                                End If
                            End If
                        End If

                        'FUNCIONALIDAD LINEAS AUTOMATICAS FACTURACION -- GASTOS
                        If txtGastos.Text <> "" Then
                            cmd2 = New SqlClient.SqlCommand("Select * from FacturasMLLineasAdicionales where empresa=0", db)
                            dadevo1 = New SqlClient.SqlDataAdapter(cmd2)
                            cbdevo1 = New SqlClient.SqlCommandBuilder(dadevo1)
                            dt1 = New DataTable
                            dadevo1.Fill(dt1)
                            Dim drFacLineas As DataRow
                            drFacLineas = dt1.NewRow
                            drFacLineas.Item("Empresa") = CodigoEmpresa
                            drFacLineas.Item("Cliente") = dtDisco.Rows(i2).Item("CodAbonado")
                            Dim dtAux1 As New DataTable
                            Dim cmdAux As New SqlClient.SqlCommand("Select top 1 AñoLectura,BimLectura from ReciboGrafico where empresa=" & CodigoEmpresa & " and CodAbonado=" & drFacLineas.Item("Cliente") & " order by AñoLectura desc,BimLectura desc", db)
                            Dim daAux As New SqlClient.SqlDataAdapter(cmdAux)
                            dtAux1 = New DataTable
                            daAux.Fill(dtAux1)
                            If dtAux1.Rows.Count <> 0 Then
                                drFacLineas.Item("AñoAFacturar") = dtAux1.Rows(0).Item("AñoLectura")
                                drFacLineas.Item("MesAFacturar") = dtAux1.Rows(0).Item("BimLectura")
                            Else
                                drFacLineas.Item("AñoAFacturar") = 0
                                drFacLineas.Item("MesAFacturar") = 0
                            End If
                            ' Month 12 moves to month 1 of the next year. Month 6 does the same
                            ' only when MesesPeriodo of the client's period gives 2, otherwise it
                            ' adds one, and it stays 6 if the client row is missing. Any other
                            ' month adds one. With no reading, year 0 month 0 becomes month 1.
                            If drFacLineas.Item("MesAFacturar") = 12 Then
                                drFacLineas.Item("AñoAFacturar") = drFacLineas.Item("AñoAFacturar") + 1
                                drFacLineas.Item("MesAFacturar") = 1
                            Else
                                If drFacLineas.Item("MesAFacturar") = 6 Then
                                    cmdAux.CommandText = "Select PeriodoFacturacion from Abonados where empresa=" & CodigoEmpresa & " and CodAbonado=" & drFacLineas.Item("Cliente") & ""
                                    daAux = New SqlClient.SqlDataAdapter(cmdAux)
                                    dtAux1 = New DataTable
                                    daAux.Fill(dtAux1)
                                    If dtAux1.Rows.Count <> 0 Then
                                        If MesesPeriodo(dtAux1.Rows(0).Item("PeriodoFacturacion")) = 2 Then
                                            drFacLineas.Item("AñoAFacturar") = drFacLineas.Item("AñoAFacturar") + 1
                                            drFacLineas.Item("MesAFacturar") = 1
                                        Else
                                            drFacLineas.Item("MesAfacturar") += 1
                                        End If
                                    End If
                                Else
                                    drFacLineas.Item("MesAfacturar") += 1
                                End If
                            End If
                            ' ConceptoAdicional, declared outside this method, names the library
                            ' concept. Its description, or empty text when none is found, then
                            ' gets the invoice number and the invoice date as dd/MM/yyyy appended.
                            drFacLineas.Item("CodigoBiblioteca") = ConceptoAdicional
                            cmdAux.CommandText = "Select Descripcion from FacturasMLLineasBiblioteca where empresa=" & CodigoEmpresa & " and Codigo=" & ConceptoAdicional & ""
                            daAux = New SqlClient.SqlDataAdapter(cmdAux)
                            dtAux1 = New DataTable
                            daAux.Fill(dtAux1)
                            If dtAux1.Rows.Count <> 0 Then
                                If IsDBNull(dtAux1.Rows(0).Item("Descripcion")) = False Then
                                    drFacLineas.Item("Descripcion") = dtAux1.Rows(0).Item("Descripcion")
                                End If
                            End If
                            If IsDBNull(drFacLineas.Item("Descripcion")) Then drFacLineas.Item("Descripcion") = ""
                            drFacLineas.Item("Descripcion") = drFacLineas.Item("Descripcion") & " Factura Nº " & NumFactura & " Fecha " & Format(dtRec.Rows(0).Item("Fecha_Factura"), "dd/MM/yyyy")
                            'BUSCO EL MAXIMO DE LINEAS DEL CLIENTE PARA ESE PERIODO
                            cmdAux.CommandText = "Select max(linea) as Maximo from FacturasMLLineasAdicionales where empresa=" & CodigoEmpresa & " and cliente=" & drFacLineas.Item("Cliente") & " and AñoAFacturar=" & drFacLineas.Item("AñoAFacturar") & " and MesAFacturar=" & drFacLineas.Item("MesAFacturar") & ""
                            daAux = New SqlClient.SqlDataAdapter(cmdAux)
                            dtAux1 = New DataTable
                            daAux.Fill(dtAux1)
                            If dtAux1.Rows.Count <> 0 Then
                                If IsDBNull(dtAux1.Rows(0).Item("Maximo")) = False Then
                                    drFacLineas.Item("Linea") = dtAux1.Rows(0).Item("Maximo") + 1
                                Else
                                    drFacLineas.Item("Linea") = 1
                                End If
                            Else
                                drFacLineas.Item("Linea") = 1
                            End If
                            ' Quantity is 1, so unit price and amount are both the typed expense.
                            ' CDbl follows the current culture, and non-numeric text throws,
                            ' ending the capture.
                            drFacLineas.Item("Cantidad") = 1
                            drFacLineas.Item("PrecioUnitario") = CDbl(txtGastos.Text)
                            drFacLineas.Item("Importe") = CDbl(txtGastos.Text)
                            dt1.Rows.Add(drFacLineas)
                            dadevo1.Update(dt1)
                        End If

                        'Compruebo si ya ha sido marcado como impagado. Lo depositará varios positivos después
                        If dtRec.Rows(0).Item("situacion_efecto").ToString = "IM" Then
                            MsgBox("El recibo " & dtRec.Rows(0).Item("numero_recibo") & " del abonado " & dtDisco.Rows(i2).Item("codabonado") & " ya es impagado.", MsgBoxStyle.Exclamation)
                            dtDisco.Rows(i2).Item("existeimpagado") = "SI"
                            dtDevo = New DataTable
                            daDevo.Fill(dtDevo)
                            Dim drDevo As DataRow
                            drDevo = dtDevo.NewRow
                            drDevo.Item("Empresa") = CodigoEmpresa
                            drDevo.Item("NumeroRecibo") = dtDisco.Rows(i2).Item("Factura")
                            Dim cmdTmp2 As New SqlClient.SqlCommand("Select max(orden) as Maximo from DevolucionesRecibos where empresa=" & CodigoEmpresa & " and NumeroRecibo='" & dtDisco.Rows(i2).Item("Factura") & "'", db)
                            Dim daTmp As New SqlClient.SqlDataAdapter(cmdTmp2)
                            dtAux = New DataTable
                            daTmp.Fill(dtAux)
                            If dtAux.Rows.Count > 0 Then
                                If IsDBNull(dtAux.Rows(0).Item("Maximo")) = False Then
                                    ' An aggregate without GROUP BY always returns one row, so a
                                    ' receipt with no earlier returns arrives as a null Maximo and
                                    ' gets Orden 1.
                                    drDevo.Item("Orden") = dtAux.Rows(0).Item("Maximo") + 1
                                Else
                                    drDevo.Item("Orden") = 1
                                End If
                            Else
                                drDevo.Item("Orden") = 1
                            End If
                            drDevo.Item("Fecha") = CDate(dtpFecha.Text)
                            drDevo.Item("NumeroDevolucion") = txtNRemesa.Text
                            drDevo.Item("CodigoCliente") = dtDisco.Rows(i2).Item("codabonado")
                            If IsDBNull(dtDisco.Rows(i2).Item("importe")) = False Then drDevo.Item("Importe") = dtDisco.Rows(i2).Item("importe") Else drDevo.Item("Importe") = 0
                            ContTotales = ContTotales + drDevo.Item("Importe")
                            ' Here and in the next branch NumeroFactura takes the receipt's
                            ' Codigo_Factura, whereas the not-found path stores the staged number.
                            drDevo.Item("NumeroFactura") = dtRec.Rows(0).Item("Codigo_Factura")
                            drDevo.Item("Conformacion") = "N"
                            drDevo.Item("Contabilizado") = "N"
                            drDevo.Item("Gestor") = CodigoUsuario
                            dtDevo.Rows.Add(drDevo)
                            daDevo.Update(dtDevo)
                        Else
                            'Actualizamos el recibo a impagado con el motivo
                            dtRec.Rows(0).Item("situacion_efecto") = "IM"
                            dtRec.Rows(0).Item("IncidenciaBanco") = dtDisco.Rows(i2).Item("Motivo")
                            dtDevo = New DataTable
                            daDevo.Fill(dtDevo)
                            Dim drDevo As DataRow
                            drDevo = dtDevo.NewRow
                            drDevo.Item("Empresa") = CodigoEmpresa
                            ' This branch keys the return by the receipt's own number and client
                            ' from RECIBO rather than by the staged values.
                            drDevo.Item("NumeroRecibo") = dtRec.Rows(0).Item("Numero_Recibo")
                            Dim cmdTmp2 As New SqlClient.SqlCommand("Select max(orden) as Maximo from DevolucionesRecibos where empresa=" & CodigoEmpresa & " and NumeroRecibo='" & dtRec.Rows(0).Item("Numero_Recibo") & "'", db)
                            Dim daTmp As New SqlClient.SqlDataAdapter(cmdTmp2)
                            dtAux = New DataTable
                            daTmp.Fill(dtAux)
                            If dtAux.Rows.Count > 0 Then
                                If IsDBNull(dtAux.Rows(0).Item("Maximo")) = False Then
                                    drDevo.Item("Orden") = dtAux.Rows(0).Item("Maximo") + 1
                                Else
                                    drDevo.Item("Orden") = 1
                                End If
                            Else
                                drDevo.Item("Orden") = 1
                            End If
                            drDevo.Item("Fecha") = CDate(dtpFecha.Text)
                            drDevo.Item("NumeroDevolucion") = txtNRemesa.Text
                            drDevo.Item("CodigoCliente") = dtRec.Rows(0).Item("Codigo_Cliente")
                            If IsDBNull(dtDisco.Rows(i2).Item("importe")) = False Then drDevo.Item("Importe") = dtDisco.Rows(i2).Item("importe") Else drDevo.Item("Importe") = 0
                            ContTotales = ContTotales + drDevo.Item("Importe")
                            ContTotales1 = ContTotales1 + drDevo.Item("Importe")
                            drDevo.Item("NumeroFactura") = dtRec.Rows(0).Item("Codigo_Factura")
                            ' Conformacion S marks a return matched to a receipt that is now
                            ' unpaid, and only these returns add to ContTotales1.
                            drDevo.Item("Conformacion") = "S"
                            drDevo.Item("Contabilizado") = "N"
                            drDevo.Item("Gestor") = CodigoUsuario
                            dtDevo.Rows.Add(drDevo)
                            daDevo.Update(dtDevo)
                            'Vamos a actualizar el fichero de impagados añadiéndole un registro
                            dtImpa = New DataTable
                            daImpa.Fill(dtImpa)
                            ' The receipt's fields are copied, with 0 or empty text for nulls. The
                            ' exception is fecha_vencimiento, which stays null so the letter-date
                            ' step falls back to the unpaid date.
                            drImp = dtImpa.NewRow
                            drImp.Item("TipoCliente") = dtRec.Rows(0).Item("TipoCliente")
                            drImp.Item("codigo_empresa") = CodigoEmpresa
                            If IsDBNull(dtRec.Rows(0).Item("numero_recibo")) = False Then
                                drImp.Item("numero_recibo") = dtRec.Rows(0).Item("numero_recibo")
                            Else
                                drImp.Item("numero_recibo") = 0
                            End If
                            If IsDBNull(dtRec.Rows(0).Item("codigo_cliente")) = False Then
                                drImp.Item("codigo_cliente") = dtRec.Rows(0).Item("codigo_cliente")
                            Else
                                drImp.Item("codigo_cliente") = 0
                            End If
                            If IsDBNull(dtRec.Rows(0).Item("codigo_factura")) = False Then
                                drImp.Item("codigo_factura") = dtRec.Rows(0).Item("codigo_factura")
                            Else
                                drImp.Item("codigo_factura") = 0
                            End If
                            If IsDBNull(dtRec.Rows(0).Item("fecha_factura")) = False Then
                                drImp.Item("fecha_factura") = dtRec.Rows(0).Item("fecha_factura")
                            Else
                                drImp.Item("fecha_factura") = 0
                            End If
                            If IsDBNull(dtRec.Rows(0).Item("importe")) = False Then
                                drImp.Item("importe") = dtRec.Rows(0).Item("importe")
                            Else
                                drImp.Item("importe") = 0
                            End If
                            If IsDBNull(dtRec.Rows(0).Item("forma_de_pago")) = False Then
                                drImp.Item("forma_de_pago") = dtRec.Rows(0).Item("forma_de_pago")
                            Else
                                drImp.Item("forma_de_pago") = 0
                            End If
                            If IsDBNull(dtRec.Rows(0).Item("fecha_vencimiento")) = False Then
                                drImp.Item("fecha_vencimiento") = dtRec.Rows(0).Item("fecha_vencimiento")
                            Else
                                drImp.Item("fecha_vencimiento") = System.DBNull.Value
                            End If
                            If IsDBNull(dtRec.Rows(0).Item("codigo_banco_domiciliado")) = False Then
                                drImp.Item("codigo_banco_domiciliado") = dtRec.Rows(0).Item("codigo_banco_domiciliado")
                            Else
                                drImp.Item("codigo_banco_domiciliado") = 0
                            End If
                            If IsDBNull(dtRec.Rows(0).Item("codigo_sucursal_domiciliado")) = False Then
                                drImp.Item("codigo_sucursal_domiciliado") = dtRec.Rows(0).Item("codigo_sucursal_domiciliado")
                            Else
                                drImp.Item("codigo_sucursal_domiciliado") = 0
                            End If
                            If IsDBNull(dtRec.Rows(0).Item("clave_oficial_bancaria")) = False Then
                                drImp.Item("clave_oficial_bancaria") = dtRec.Rows(0).Item("clave_oficial_bancaria")
                            Else
                                drImp.Item("clave_oficial_bancaria") = ""
                            End If
                            If IsDBNull(dtRec.Rows(0).Item("codigo_remesa")) = False Then
                                drImp.Item("codigo_remesa") = dtRec.Rows(0).Item("codigo_remesa")
                            Else
                                drImp.Item("codigo_remesa") = 0
                            End If
                            If IsDBNull(dtRec.Rows(0).Item("situacion_efecto")) = False Then
                                drImp.Item("situacion_efecto") = dtRec.Rows(0).Item("situacion_efecto")
                            Else
                                drImp.Item("situacion_efecto") = ""
                            End If
                            If IsDBNull(dtRec.Rows(0).Item("situacion_listado")) = False Then
                                drImp.Item("situacion_listado") = dtRec.Rows(0).Item("situacion_listado")
                            Else
                                drImp.Item("situacion_listado") = ""
                            End If
                            ' A null payment date and a paid amount of 0 leave the new unpaid
                            ' record open; the credit-note step below may fill them.
                            drImp.Item("fecha_pago") = System.DBNull.Value
                            If IsDBNull(dtRec.Rows(0).Item("medio_pago")) = False Then
                                drImp.Item("medio_pago") = dtRec.Rows(0).Item("medio_pago")
                            Else
                                drImp.Item("medio_pago") = 0
                            End If
                            drImp.Item("importe_pago") = 0
                            If IsDBNull(dtRec.Rows(0).Item("observaciones")) = False Then
                                drImp.Item("observaciones") = dtRec.Rows(0).Item("observaciones")
                            Else
                                drImp.Item("observaciones") = ""
                            End If
                            ' When the receipt came from a remittance, its Remesa row supplies the
                            ' collection date (only when set) and the bank and branch recorded for
                            ' the unpaid record.
                            If IsDBNull(dtRec.Rows(0).Item("codigo_remesa")) = False Then
                                drImp.Item("Remesa_cobro") = dtRec.Rows(0).Item("Codigo_Remesa")
                                'Hay que consultar la remesa en la que nos cobraron la factura.
                                Dim cmd37 As New SqlClient.SqlCommand("Select * from Remesa where Codigo_Empresa=" & CodigoEmpresa & " and Codigo_Remesa=" & dtRec.Rows(0).Item("Codigo_remesa") & "", db)
                                Dim da37 As New SqlClient.SqlDataAdapter(cmd37)
                                Dim dt37 As New DataTable
                                da37.Fill(dt37)
                                If dt37.Rows.Count <> 0 Then
                                    If IsDBNull(dt37.Rows(0).Item("fecha_remesado")) = False Then
                                        drImp.Item("fecha_remesa_cobro") = dt37.Rows(0).Item("fecha_remesado")
                                    End If
                                    drImp.Item("BancoImpagado") = dt37.Rows(0).Item("Codigo_Banco_Remesado")
                                    drImp.Item("SucursalImpagado") = dt37.Rows(0).Item("Codigo_Sucursal_Remesado")
                                End If
                            End If
                            drImp.Item("fecha_impagado") = CDate(dtpFechaImpagado.Text)
                            ' The unpaid amount is the receipt importe stored while staging, not
                            ' the value the receipt holds now.
                            drImp.Item("importe_impagado") = dtDisco.Rows(i2).Item("importe")
                            '---------------------------
                            'Vamos a comprobar que tipo de recargo vamos a aplicar

                            cmdTmp2.CommandText = "Select RecargoImpagado from Abonados where empresa=" & CodigoEmpresa & " and CodAbonado=" & drImp.Item("Codigo_Cliente") & " and RecargoImpagado='S' "
                            daTmp = New SqlClient.SqlDataAdapter(cmdTmp2)
                            dtAux = New DataTable
                            daTmp.Fill(dtAux)
                            If dtAux.Rows.Count <> 0 Then
                                ' With Escalado set and CoD "C" (CoD is one of the startup fields
                                ' the start dialog also sets), the band must hold the amount
                                ' strictly between Desde and Hasta. So 100 matches no band 0 to
                                ' 100, and expenses end at 0. Otherwise a fixed amount wins over
                                ' the percentage.
                                If Escalado = True And CoD = "C" Then
                                    'compruebo que el importe del recibo en el que nos encontramos cae en alguna franja escalado
                                    'En caso positivo debe tener en cuenta ese importe, en caso negativo debe como en el resto de casos tener en cuenta el combo para saber que
                                    'importe debe aplicar en el impagado
                                    Dim dtEscalado As DataTable
                                    Dim cmdEscalado As New SqlClient.SqlCommand("Select * from ImpagadosGastosEscalado where empresa = @empresa and Desde < @importe and Hasta > @importe", db)
                                    cmdEscalado.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                    cmdEscalado.Parameters.Add("@importe", SqlDbType.Float).Value = dtDisco.Rows(i2).Item("importe")
                                    Dim daEscalado As New SqlClient.SqlDataAdapter(cmdEscalado)
                                    dtEscalado = New DataTable
                                    daEscalado.Fill(dtEscalado)
                                    If dtEscalado.Rows.Count > 0 Then
                                        drImp.Item("importe_gastos") = dtEscalado.Rows(0).Item("Recargo")
                                    Else
                                        If drImp.Item("importe_gastos") Is DBNull.Value Then
                                            drImp.Item("Importe_Gastos") = 0
                                        End If
                                    End If
                                Else
                                    If txtImporteFijo.Text <> "" Then
                                        drImp.Item("importe_gastos") = CDbl(txtImporteFijo.Text)
                                    Else
                                        If txtSImporte.Text <> "" Then
                                            ' The percentage applies to the receipt's current
                                            ' importe, not the staged one: 250 at 2 gives 5.00
                                            ' after rounding to 2 decimals.
                                            drImp.Item("Importe_gastos") = RoundSys(dtRec.Rows(0).Item("Importe") * txtSImporte.Text / 100, 2)
                                        Else
                                            drImp.Item("Importe_Gastos") = 0
                                        End If
                                    End If
                                End If
                            Else
                                drImp.Item("Importe_Gastos") = 0
                            End If
                            ' Observations start as the reason code. When DevolucionesMotivosSEPA
                            ' has a description, the code, a space and the description are joined
                            ' and cut to 60 characters: a 4-character code and a 70-character
                            ' description give 75 characters, and the first 60 are kept.
                            drImp.Item("destino_cobro") = 0
                            drImp.Item("observaciones_impagado") = ""
                            If IsDBNull(dtDisco.Rows(i2).Item("Motivo")) = False Then
                                drImp.Item("Observaciones_impagado") = dtDisco.Rows(i2).Item("Motivo")
                                cmdTmp2.CommandText = "Select Descripcion from DevolucionesMotivosSEPA where empresa=" & CodigoEmpresa & " and Motivo=@Motivo"
                                ' The parameter stays on cmdTmp2 for the later queries, which do
                                ' not reference it.
                                cmdTmp2.Parameters.Add("@Motivo", SqlDbType.NVarChar).Value = dtDisco.Rows(i2).Item("Motivo").ToString
                                daTmp = New SqlClient.SqlDataAdapter(cmdTmp2)
                                dtAux = New DataTable
                                daTmp.Fill(dtAux)
                                If dtAux.Rows.Count <> 0 Then
                                    If IsDBNull(dtAux.Rows(0).Item("Descripcion")) = False Then
                                        Dim cadObs As Object
                                        cadObs = drImp.Item("Observaciones_impagado") & " " & dtAux.Rows(0).Item("Descripcion")
                                        If cadObs.ToString.Length > 60 Then
                                            cadObs = cadObs.ToString.Substring(0, 60)
                                        End If
                                        drImp.Item("Observaciones_impagado") = cadObs
                                    End If
                                End If
                            End If
                            ' State "0" matches EstadoOrigen '0' in the Cortesias row used next,
                            ' the first of the day counts that chain the planned dates together.
                            drImp.Item("estado_impagado") = "0"
                            'COMPROBAMOS QUE EXISTE LA FACTURA DE ABONO, SI EXISTE PONEMOS A CANCELADO EL RECIBO Y SE CREA UN NUEVO RECIBO MANUAL.
                            If chkPasarARecibos.Checked = True Then
                                ' Runs before the dates and the record are saved, with the receipt
                                ' number and client. An exception from it ends the capture with
                                ' the receipt not yet written back.
                                TraspasoRecibosCaja(dtRec.Rows(0).Item("numero_recibo"), drImp.Item("codigo_cliente"), 1, 1, False)
                            End If
                            ' The commission is stored only when nonzero, rounded to 2 decimals
                            ' and added to ImporteComision: 1.234 becomes 1.23, and three receipts
                            ' add 3.69.
                            If Comision <> 0 Then
                                drImp.Item("ComisionCargada") = 0
                                drImp.Item("ComisionCalculada") = RoundSys(Comision, 2)
                                ImporteComision = ImporteComision + RoundSys(drImp.Item("ComisionCalculada"), 2)
                            End If
                            ImporteSuma = ImporteSuma + RoundSys(dtDisco.Rows(i2).Item("importe"), 2)

                            ' TipoCliente falls back to 9999 when the client row is missing, or
                            ' its TipoCli is null or 0; it keys every Cortesias lookup below.
                            cmdTmp2.CommandText = "Select TipoCli from Abonados where empresa=" & CodigoEmpresa & " and CodAbonado=" & drImp.Item("Codigo_Cliente") & ""
                            daTmp = New SqlClient.SqlDataAdapter(cmdTmp2)
                            dtAux = New DataTable
                            daTmp.Fill(dtAux)
                            Dim TipoCliente As Long
                            If dtAux.Rows.Count <> 0 Then
                                If IsDBNull(dtAux.Rows(0).Item("TipoCli")) = False Then
                                    If dtAux.Rows(0).Item("TipoCli") <> 0 Then
                                        TipoCliente = dtAux.Rows(0).Item("TipoCli")
                                    Else
                                        TipoCliente = "9999"
                                    End If
                                Else
                                    TipoCliente = "9999"
                                End If
                            Else
                                TipoCliente = "9999"
                            End If
                            'Compruebo cuando cae la fecha de cartaaviso
                            cmdTmp2.CommandText = "Select FechaVto from Empresa where codigoempresa=" & CodigoEmpresa & ""
                            daTmp = New SqlClient.SqlDataAdapter(cmdTmp2)
                            dtAux = New DataTable
                            daTmp.Fill(dtAux)
                            Dim FechaVto As Boolean
                            If dtAux.Rows.Count <> 0 Then
                                If IsDBNull(dtAux.Rows(0).Item("FechaVto")) = False Then
                                    If dtAux.Rows(0).Item("FechaVto") = 1 Then
                                        FechaVto = True
                                    Else
                                        FechaVto = False
                                    End If
                                Else
                                    FechaVto = False
                                End If
                            Else
                                FechaVto = False
                            End If
                            ' Planned notice-letter date: the base date plus the days of the 0 to
                            ' 1 step, for example 15 days after the unpaid date. A missing row,
                            ' null or 0 days keeps the base date.
                            cmdTmp2.CommandText = "Select Dias from Cortesias where empresa=" & CodigoEmpresa & " and TipoCliente=" & TipoCliente & " and EstadoOrigen='0' and EstadoDestino='1'"
                            daTmp = New SqlClient.SqlDataAdapter(cmdTmp2)
                            dtAux = New DataTable
                            daTmp.Fill(dtAux)
                            If dtAux.Rows.Count <> 0 Then
                                If IsDBNull(dtAux.Rows(0).Item("Dias")) = False Then
                                    If dtAux.Rows(0).Item("Dias") <> 0 Then
                                        If FechaVto = False Or IsDBNull(drImp.Item("Fecha_Vencimiento")) Then
                                            ' Date.Parse turns the stored value back into a Date
                                            ' through its text before the days are added.
                                            drImp.Item("FechaPrev_CartaAviso") = Date.Parse(drImp.Item("Fecha_Impagado")).AddDays(dtAux.Rows(0).Item("Dias"))
                                        Else
                                            drImp.Item("FechaPrev_CartaAviso") = Date.Parse(drImp.Item("Fecha_Vencimiento")).AddDays(dtAux.Rows(0).Item("Dias"))
                                        End If
                                    Else
                                        If FechaVto = False Or IsDBNull(drImp.Item("Fecha_Vencimiento")) Then
                                            drImp.Item("FechaPrev_CartaAviso") = drImp.Item("Fecha_Impagado")
                                        Else
                                            drImp.Item("FechaPrev_CartaAviso") = drImp.Item("Fecha_Vencimiento")
                                        End If
                                    End If
                                Else
                                    If FechaVto = False Or IsDBNull(drImp.Item("Fecha_Vencimiento")) Then
                                        drImp.Item("FechaPrev_CartaAviso") = drImp.Item("Fecha_Impagado")
                                    Else
                                        drImp.Item("FechaPrev_CartaAviso") = drImp.Item("Fecha_Vencimiento")
                                    End If
                                End If
                            Else
                                If FechaVto = False Or IsDBNull(drImp.Item("Fecha_Vencimiento")) Then
                                    drImp.Item("FechaPrev_CartaAviso") = drImp.Item("Fecha_Impagado")
                                Else
                                    drImp.Item("FechaPrev_CartaAviso") = drImp.Item("Fecha_Vencimiento")
                                End If
                            End If
                            'COMPRUEBO SI EL DIA ES FESTIVO DE LA LOCALIDAD DEL ABONADO. EN CASO DE SER FESTIVO PASO AL DIA SIGUIENTE.
                            ComprobarDias(drImp, "FechaPrev_CartaAviso", CDate(drImp.Item("FechaPrev_CartaAviso")))

                            'Cartas y Cortes
                            If CoD = "D" Or CoD = "G" Then
                                cmdTmp2.CommandText = "Select Dias from Cortesias where empresa=" & CodigoEmpresa & " and TipoCliente=" & TipoCliente & " and EstadoOrigen='1' and EstadoDestino='C'"
                                daTmp = New SqlClient.SqlDataAdapter(cmdTmp2)
                                dtAux = New DataTable
                                daTmp.Fill(dtAux)
                                If dtAux.Rows.Count <> 0 Then
                                    If IsDBNull(dtAux.Rows(0).Item("Dias")) = False Then
                                        If dtAux.Rows(0).Item("Dias") <> 0 Then
                                            drImp.Item("FechaPrev_CartaCorte") = Date.Parse(drImp.Item("FechaPrev_CartaAviso")).AddDays(dtAux.Rows(0).Item("Dias"))
                                        Else
                                            drImp.Item("FechaPrev_CartaCorte") = drImp.Item("FechaPrev_CartaAviso")
                                        End If
                                    Else
                                        drImp.Item("FechaPrev_CartaCorte") = drImp.Item("FechaPrev_CartaAviso")
                                    End If
                                Else
                                    drImp.Item("FechaPrev_CartaCorte") = drImp.Item("FechaPrev_CartaAviso")
                                End If
                                ComprobarDias(drImp, "FechaPrev_CartaCorte", CDate(drImp.Item("FechaPrev_CartaCorte")))
                            Else
                                cmdTmp2.CommandText = "Select Dias from Cortesias where empresa=" & CodigoEmpresa & " and TipoCliente=" & TipoCliente & " and EstadoOrigen='1' and EstadoDestino='C1'"
                                daTmp = New SqlClient.SqlDataAdapter(cmdTmp2)
                                dtAux = New DataTable
                                daTmp.Fill(dtAux)
                                If dtAux.Rows.Count <> 0 Then
                                    If IsDBNull(dtAux.Rows(0).Item("Dias")) = False Then
                                        If dtAux.Rows(0).Item("Dias") <> 0 Then
                                            drImp.Item("FechaPrev_CartaCorte1") = Date.Parse(drImp.Item("FechaPrev_CartaAviso")).AddDays(dtAux.Rows(0).Item("Dias"))
                                        Else
                                            drImp.Item("FechaPrev_CartaCorte1") = drImp.Item("FechaPrev_CartaAviso")
                                        End If
                                    Else
                                        drImp.Item("FechaPrev_CartaCorte1") = drImp.Item("FechaPrev_CartaAviso")
                                    End If
                                Else
                                    drImp.Item("FechaPrev_CartaCorte1") = drImp.Item("FechaPrev_CartaAviso")
                                End If
                                ComprobarDias(drImp, "FechaPrev_CartaCorte1", CDate(drImp.Item("FechaPrev_CartaCorte1")))
                                cmdTmp2.CommandText = "Select Dias from Cortesias where empresa=" & CodigoEmpresa & " and TipoCliente=" & TipoCliente & " and EstadoOrigen='C1' and EstadoDestino='C'"
                                daTmp = New SqlClient.SqlDataAdapter(cmdTmp2)
                                dtAux = New DataTable
                                daTmp.Fill(dtAux)
                                If dtAux.Rows.Count <> 0 Then
                                    If IsDBNull(dtAux.Rows(0).Item("Dias")) = False Then
                                        If dtAux.Rows(0).Item("Dias") <> 0 Then
                                            drImp.Item("FechaPrev_CartaCorte") = Date.Parse(drImp.Item("FechaPrev_CartaCorte1")).AddDays(dtAux.Rows(0).Item("Dias"))
                                        Else
                                            drImp.Item("FechaPrev_CartaCorte") = drImp.Item("FechaPrev_CartaCorte1")
                                        End If
                                    Else
                                        drImp.Item("FechaPrev_CartaCorte") = drImp.Item("FechaPrev_CartaCorte1")
                                    End If
                                Else
                                    drImp.Item("FechaPrev_CartaCorte") = drImp.Item("FechaPrev_CartaCorte1")
                                End If
                            End If
                            ' For the C1 path this is the cut-letter date's only check; for "D"
                            ' and "G" it runs a second time on the same column.
                            ComprobarDias(drImp, "FechaPrev_CartaCorte", CDate(drImp.Item("FechaPrev_CartaCorte")))
                            'Corte
                            cmdTmp2.CommandText = "Select Dias from Cortesias where empresa=" & CodigoEmpresa & " and TipoCliente=" & TipoCliente & " and EstadoOrigen='C' and EstadoDestino='O'"
                            daTmp = New SqlClient.SqlDataAdapter(cmdTmp2)
                            dtAux = New DataTable
                            daTmp.Fill(dtAux)
                            If dtAux.Rows.Count <> 0 Then
                                If IsDBNull(dtAux.Rows(0).Item("Dias")) = False Then
                                    If dtAux.Rows(0).Item("Dias") <> 0 Then
                                        drImp.Item("FechaPrev_Corte") = Date.Parse(drImp.Item("FechaPrev_CartaCorte")).AddDays(dtAux.Rows(0).Item("Dias"))
                                    Else
                                        drImp.Item("FechaPrev_Corte") = drImp.Item("FechaPrev_CartaCorte")
                                    End If
                                Else
                                    drImp.Item("FechaPrev_Corte") = drImp.Item("FechaPrev_CartaCorte")
                                End If
                            Else
                                drImp.Item("FechaPrev_Corte") = drImp.Item("FechaPrev_CartaCorte")
                            End If
                            ComprobarDias(drImp, "FechaPrev_Corte", CDate(drImp.Item("FechaPrev_Corte")))
                            ' Called once every planned date is set, and before the record is
                            ' saved.
                            ActualizarFechasPrevistas(drImp)
                            '-----------------------------------------------------------
                            'Compruebo que existe el Abono en el recibo para cecharlo de cuentas
                            cmd1 = New SqlClient.SqlCommand("Select DevolucionesAutorizacion.NumeroRecibo from DevolucionesAutorizacion inner join Recibo on DevolucionesAutorizacion.empresa=Recibo.codigo_empresa and DevolucionesAutorizacion.NumeroRecibo=Recibo.Numero_Recibo where DevolucionesAutorizacion.empresa=" & CodigoEmpresa & " and DevolucionesAutorizacion.ReciboOrigen=" & drImp.Item("Numero_Recibo") & " and DevolucionesAutorizacion.Situacion='RF' and isnull(Recibo.situacion_efecto,'PE')='PE'", db)
                            Dim dadevo11 As New SqlClient.SqlDataAdapter(cmd1)
                            dtData = New DataTable
                            dadevo11.Fill(dtData)
                            If dtData.Rows.Count <> 0 Then
                                Dim cmdFra As New SqlClient.SqlCommand("Select * from Recibo where codigo_empresa=" & CodigoEmpresa & " and Numero_Recibo=" & dtData.Rows(0).Item("NumeroRecibo") & "", db)
                                Dim daFra As New SqlClient.SqlDataAdapter(cmdFra)
                                Dim cbFra As New SqlClient.SqlCommandBuilder(daFra)
                                Dim dtFra As New DataTable
                                daFra.Fill(dtFra)
                                ' The credit note is marked PA, and its paid amount equals its own
                                ' importe; the payment date is today's date as dd/MM/yyyy text,
                                ' converted by the column.
                                dtFra.Rows(0).Item("Situacion_Efecto") = "PA"
                                dtFra.Rows(0).Item("Fecha_Pago") = Format(Now, "dd/MM/yyyy")
                                dtFra.Rows(0).Item("Importe_Pago") = dtFra.Rows(0).Item("Importe")
                                dtFra.Rows(0).Item("Medio_Pago") = "Cancelado por Impagado"
                                daFra.Update(dtFra)
                                ' Deletes only the credit note's RecibosCaja rows still pending
                                ' (null counts as PE), matched by number and client.
                                Dim cmdDeleteFac As New SqlClient.SqlCommand("Delete from RecibosCaja where isnull(Situacion_Efecto,'PE')='PE' and codigo_empresa=" & CodigoEmpresa & " and Numero_Recibo=" & dtFra.Rows(0).Item("Numero_REcibo") & " and Codigo_Cliente=" & dtFra.Rows(0).Item("Codigo_cliente") & "", db)
                                cmdDeleteFac.ExecuteNonQuery()
                                drImp.Item("Estado_Impagado") = "CA"
                                drImp.Item("Fecha_Pago") = Format(Now, "dd/MM/yyyy")
                                drImp.Item("Importe_Pago") = dtRec.Rows(0).Item("Importe")
                                drImp.Item("Medio_Pago") = "Cancelado por Abono"
                                drImp.Item("IMPORTE_PAGO") = dtRec.Rows(0).Item("Importe")
                                drImp.Item("Fecha_PAGO") = Format(Now, "dd/MM/yyyy")
                                If IsDBNull(drImp.Item("Observaciones")) Then drImp.Item("Observaciones") = ""
                                ' Observations are cut to 190 characters before the note is
                                ' appended, so 200 characters become the first 190 plus " Abono
                                ' nº" and the number.
                                Dim OperLogChars As Integer = drImp.Item("Observaciones").ToString.Length
                                Dim Observaciones As String = ""
                                If OperLogChars > 190 Then
                                    Observaciones = drImp.Item("Observaciones").ToString.Substring(0, 190)
                                Else
                                    Observaciones = drImp.Item("Observaciones").ToString
                                End If
                                drImp.Item("Observaciones") = Observaciones & " Abono nº" & dtData.Rows(0).Item("NumeroRecibo").ToString
                                dtRec.Rows(0).Item("Fecha_Pago") = Format(Now, "dd/MM/yyyy")
                                dtRec.Rows(0).Item("Importe_Pago") = dtRec.Rows(0).Item("Importe")
                                dtRec.Rows(0).Item("Medio_Pago") = "Cancelado por Abono"
                                If IsDBNull(dtRec.Rows(0).Item("Observaciones")) Then dtRec.Rows(0).Item("Observaciones") = ""
                                OperLogChars = dtRec.Rows(0).Item("Observaciones").ToString.Length
                                If OperLogChars > 190 Then
                                    Observaciones = dtRec.Rows(0).Item("Observaciones").ToString.Substring(0, 190)
                                Else
                                    Observaciones = dtRec.Rows(0).Item("Observaciones").ToString
                                End If
                                dtRec.Rows(0).Item("Observaciones") = Observaciones & " Abono nº" & dtData.Rows(0).Item("NumeroRecibo").ToString
                                ' The same pending cash rows are removed for the returned receipt
                                ' itself, before its RECIBO update.
                                cmdDeleteFac.CommandText = "Delete from RecibosCaja where isnull(Situacion_Efecto,'PE')='PE' and codigo_empresa=" & CodigoEmpresa & " and Numero_Recibo=" & dtRec.Rows(0).Item("Numero_REcibo") & " and Codigo_Cliente=" & dtRec.Rows(0).Item("Codigo_cliente") & ""
                                cmdDeleteFac.ExecuteNonQuery()
                            End If
                            ' One UPDATE carries the unpaid state, the reason and any credit-note
                            ' settlement made to the receipt above.
                            daRec.Update(dtRec)

                            ' With the box checked, DatosN57Varios gets the unpaid amount plus
                            ' expenses, for example 120.50 + 5.00 = 125.50; importe_gastos is set
                            ' on every path above. With it unchecked, the payment reference fields
                            ' are copied from the receipt instead.
                            If chkIncluirImporte.Checked = True Then
                                DatosN57Varios(drImp, drImp.Item("importe_impagado") + drImp.Item("importe_gastos"), 2, True, Val(CodigoEmpresa), db)
                            Else
                                drImp.Item("NIFEmisora") = dtRec.Rows(0).Item("NIFEmisora").ToString
                                drImp.Item("Sufijo") = dtRec.Rows(0).Item("Sufijo").ToString
                                drImp.Item("Referencia") = dtRec.Rows(0).Item("Referencia").ToString
                                drImp.Item("Identi") = dtRec.Rows(0).Item("Identi").ToString
                                drImp.Item("CodigoBarras") = dtRec.Rows(0).Item("CodigoBarras").ToString
                            End If
                            dtImpa.Rows.Add(drImp)
                            ' A duplicate key (SQL Server errors 2627 and 2601) or any other error
                            ' is shown, and the loop goes on. The receipt, already written as
                            ' unpaid, and its return row stay as saved.
                            Try
                                daImpa.Update(dtImpa)
                            Catch exImpa As SqlClient.SqlException When exImpa.Number = 2627 OrElse exImpa.Number = 2601
                                MessageBox.Show("Ya existe un registro en Impagados con los mismos valores.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                            Catch exImpa As Exception
                                MessageBox.Show(exImpa.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                            End Try
                        End If
                    End If
                    ' Writes the staged row's flag changes (receipt not found, already unpaid,
                    ' cancelled by a credit note) so the report shows them.
                    daDisco.Update(dtDisco)
                End If
            Next
            ' Again a filter that loads the columns for one new row. TotalRecibos counts all
            ' staged rows, found or not, and Banco and Sucursal come from the form, not from the
            ' receipts.
            Dim cmdControl As New SqlClient.SqlCommand("Select * from DevolucionesControl where empresa=-1", db)
            Dim daControl As New SqlClient.SqlDataAdapter(cmdControl)
            Dim cbControl As New SqlClient.SqlCommandBuilder(daControl)
            Dim dtControl As New DataTable
            daControl.Fill(dtControl)
            Dim drControl As DataRow
            drControl = dtControl.NewRow
            drControl.Item("Empresa") = CodigoEmpresa
            drControl.Item("NumeroDevolucion") = txtNRemesa.Text
            drControl.Item("TipoRegistro") = 1
            drControl.Item("Fecha") = CDate(dtpFecha.Text)
            drControl.Item("TotalRecibos") = dtDisco.Rows.Count
            drControl.Item("Importe") = ContTotales
            drControl.Item("ImporteCuadrado") = ContTotales1
            drControl.Item("ImportePendiente") = ContTotales - ContTotales1
            drControl.Item("Banco") = txtCodBanco.Text
            drControl.Item("Sucursal") = txtCodSucursal.Text
            dtControl.Rows.Add(drControl)
            daControl.Update(dtControl)
            ' Receives the last matched receipt's bank and branch and the sums of newly unpaid
            ' amounts and commissions.
            GrabarRemesa(NumBanco, NumSucu, ImporteSuma, ImporteComision)

            'FIN FUNCIONALIDAD
            pbr.Visible = False
            MsgBox("El disco se ha leído correctamente", MsgBoxStyle.Information, "Lectura Disco")
            ' Answering No skips the report, but the staging table is still dropped below.
            Dim W As MsgBoxResult = MsgBox("Desea ver el listado de Recibos en el disco? ", MsgBoxStyle.YesNo)
            If W = MsgBoxResult.Yes Then
                Dim strRem As String = ""
                ' The report step adds NIF, city, phone and reason description to each staged row,
                ' plus the agent name when CoD is not "D". The term codabonado minus codabonado
                ' plus company equals the current company for any non-null client. The
                ' concatenated Motivo-plus-company text likewise ties the reason to the current
                ' company.
                If CoD = "D" Then
                    strRem = "update tmpDiscoDevolucion set tmpDiscoDevolucion.DNI=Abonados.NIF, " & _
                    "tmpDiscoDevolucion.PoblacionCliente=Ciudades.[texto-ciudad]," & _
                    "DesMotivo=DevolucionesMotivosSEPA.Descripcion," & _
                    "TelefonoCliente=Abonados.Tel1 " & _
                    "from TmpDiscoDevolucion left join Abonados on TmpDiscoDevolucion.CodAbonado=Abonados.CodAbonado and TmpDiscoDevolucion.codabonado-TmpDiscoDevolucion.codabonado+" & CodigoEmpresa & "=Abonados.empresa " & _
                    "left join Ciudades on Abonados.empresa=Ciudades.empresa and Abonados.ciudad=Ciudades.Codigo " & _
                    "left join DevolucionesMotivosSEPA on TmpDiscoDevolucion.Motivo=DevolucionesMotivosSEPA.Motivo and TmpDiscoDevolucion.Motivo + '" & CodigoEmpresa & "' =convert(nvarchar(10),DevolucionesMotivosSEPA.Motivo) + convert(nvarchar(10),DevolucionesMotivosSEPA.empresa) "


                Else
                    strRem = "update tmpDiscoDevolucion set tmpDiscoDevolucion.DNI=Abonados.NIF, " & _
                    "tmpDiscoDevolucion.PoblacionCliente=Ciudades.[texto-ciudad]," & _
                    "NombreAgente=Agentes.Nombre," & _
                    "DesMotivo=DevolucionesMotivosSEPA.Descripcion," & _
                    "TelefonoCliente=Abonados.Tel1 " & _
                    "from TmpDiscoDevolucion left join Abonados on TmpDiscoDevolucion.CodAbonado=Abonados.CodAbonado and TmpDiscoDevolucion.codabonado-TmpDiscoDevolucion.codabonado+" & CodigoEmpresa & "=Abonados.empresa " & _
                    "left join Ciudades on Abonados.empresa=Ciudades.empresa and Abonados.ciudad=Ciudades.Codigo " & _
                    "left join Agentes on Abonados.empresa=Agentes.empresa and Abonados.Agente=Agentes.Numero " & _
                    "left join DevolucionesMotivosSEPA on TmpDiscoDevolucion.Motivo=DevolucionesMotivosSEPA.Motivo and TmpDiscoDevolucion.Motivo + '" & CodigoEmpresa & "' =convert(nvarchar(10),DevolucionesMotivosSEPA.Motivo) + convert(nvarchar(10),DevolucionesMotivosSEPA.empresa) "

                End If
                ' The update runs on the staging table in the database, so the select right after
                ' reads the joined values.
                Dim cmdRem As New SqlClient.SqlCommand(strRem, db)
                cmdRem.ExecuteNonQuery()
                Dim strCom1 As String
                strCom1 = " select * from tmpDiscoDevolucion "
                Dim dtDisco1 As New DataTable
                Dim cmdDisco1 As New SqlClient.SqlCommand(strCom1, db)
                Dim daDisco1 As New SqlClient.SqlDataAdapter(cmdDisco1)
                daDisco1.Fill(dtDisco1)
                For Each dr In dtDisco1.Rows
                    ' The placeholder text goes into the in-memory table only, for the report and
                    ' the Excel file.
                    If dr.Item("DesMotivo").ToString = "" Then dr.Item("DesMotivo") = "Motivo no encontrado"
                Next
                Dim _DescripcionRem As New devolendisco

                ' Formula texts are quoted as string literals. CInt on an empty year box throws
                ' here, after all writes, and then the staging table is kept until the next
                ' capture drops it.
                _DescripcionRem.DataDefinition.FormulaFields("NombreEmpresa").Text = "'" & NombreEmpresa & "'"
                _DescripcionRem.DataDefinition.FormulaFields("Hora").Text = "'" & Format(Now, "HH:mm") & "'"
                _DescripcionRem.DataDefinition.FormulaFields("PERI").Text = "'" & FPeriodoBueno(bimestre.Text, CInt(año.Text), cmbPeriodo.Text) & "'"
                ' The report is fed from the rows just read back, not from dtDisco.
                _DescripcionRem.SetDataSource(dtDisco1)
                Me.crvv.ReportSource = _DescripcionRem
                Me.crvv.Dock = DockStyle.Fill
                Me.crvv.BringToFront()
                Me.crvv.Visible = True
                dtDisco1.TableName = "DevolucionImpagados"
                ' The same rows go to ExportacionesSEPA under the application folder, named with
                ' the date and time to the second, so successive captures get separate files.
                ExcelDataTable(dtDisco1, AppPath(True) & "ExportacionesSEPA\Impagados_" & Now.ToString("yyyyMMdd_HHmmss") & ".xlsx", True)
            End If

            ' Dropped only on this path. A run that ended early leaves the table behind, and the
            ' next run's initial drop removes it.
            Dim cmdBorrar As New SqlClient.SqlCommand("DROP TABLE tmpDISCOdevolucion", db)
            cmdBorrar.ExecuteNonQuery()
            ' VB adds numerically when one operand is a number, so "15" becomes "16" for the next
            ' capture. Non-numeric text throws into the Catch after everything else is done.
            txtNRemesa.Text += 1
        Catch ex As Exception
            ' The handler only hides the bar and reports the error; rows written before it stay in
            ' the database.
            pbr.Visible = False
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

End Class
