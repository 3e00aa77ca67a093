' Imports supplier invoices in Facturae XML form from a folder into the purchase pool tables. Each
' top-level *.xml file is edited and rewritten in place, then read twice, once as a DataSet and
' once as a deserialized EFacturaEs.Facturae object. It is stored as one header row in
' POOLCOMPRASFACTURASDATOS plus one row per invoice line in POOLCOMPRASFACTURASLINEAS. Supplier
' code, payment method and account come from the TablaProveedores row of the current company whose
' name contains MEFF. The form's db connection and CodigoEmpresa are shared across every query. A
' single error handler marks the current file as failed and resumes, so that file stops at its
' next write and is left out of the final count.
Imports C1.Win.C1TrueDBGrid
Imports System.Data.SqlClient
Imports ICSharpCode.SharpZipLib.Zip
Imports IxveVex.EFacturaEs
Imports APIVerifactu


Partial Public Class FrmFactuCompraPool
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works through every XML file in ruta in list order. Each file is handled independently: a
    ''' failure in one file does not stop the loop over the rest.
    ''' </summary>
    Public Sub ImportarFacturasXML_MEFF(ByVal ruta As String) ' Importacion de compras

        ' Any run-time error below jumps to salir. There it is shown to the user, flag is set, and
        ' execution resumes at the statement after the one that failed.
        On Error GoTo salir

        ' The list box serves as the work list. It is cleared first so that files from an earlier
        ' run are not imported again.
        lbFicherosLocales.Items.Clear()

        For Each foundFile As String In My.Computer.FileSystem.GetFiles(ruta, FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
            lbFicherosLocales.Items.Add(foundFile)
        Next

        ' HACEMOS GET DE LOS FICHEROS 
        Dim fic As Integer = 0

        ' An empty folder returns here without a message and leaves the progress bar untouched.
        If lbFicherosLocales.Items.Count = 0 Then Exit Sub

        Dim flag As Boolean = False
        Dim CantidadFacturas As Integer = 0

        flag = False
        CantidadFacturas = lbFicherosLocales.Items.Count

        ' The progress bar runs from 1 to the file count. For example, with 4 files the value
        ' steps through 1, 2, 3 and 4.
        pbrImportacion.Maximum = CantidadFacturas
        For i = 0 To lbFicherosLocales.Items.Count - 1
            pbrImportacion.Value = i + 1
            pbrImportacion.Refresh()

            ' flag is reset for each file, so an error only affects the file being processed when
            ' it was raised.
            flag = False

            ' PROCEDEMOS A LEER EL XML

            Dim k As Integer = 0
            Dim rutaArchivoXML As String = ""
            ' A listed file can disappear between listing and processing. In that case the While
            ' loop moves i forward to the next file that still exists, and the For loop's own
            ' increment then continues from that index.
            If System.IO.File.Exists(lbFicherosLocales.Items(i).ToString) = True Then
                rutaArchivoXML = lbFicherosLocales.Items(i).ToString
            Else
                Dim d As Boolean = False

                While d = False AndAlso i <= lbFicherosLocales.Items.Count - 1
                    If System.IO.File.Exists(lbFicherosLocales.Items(i).ToString) = True Then
                        rutaArchivoXML = lbFicherosLocales.Items(i).ToString
                        d = True
                        Exit While
                    End If
                    i = i + 1
                End While

            End If


            ' These three lookups run for every file, before the empty path check. If no supplier
            ' name matches, the file is skipped. If several names match, the first row returned
            ' is used.
            Dim cmd2 As New SqlClient.SqlCommand("SELECT [pro-cod] FROM [TablaProveedores] where [pro-nom] like '%MEFF%' and [pro-emp]=@EMPRESA", db)
            cmd2.Parameters.AddWithValue("@EMPRESA", CodigoEmpresa)
            ' The shared connection is opened only when it is not already open. It is left open
            ' afterwards for the later commands.
            If db.State = ConnectionState.Open Then Else db.Open()
            Dim resultadoProveedor As Object = cmd2.ExecuteScalar
            If resultadoProveedor Is Nothing OrElse resultadoProveedor Is DBNull.Value Then Continue For
            Dim codigoproveedor As Integer = Integer.Parse(resultadoProveedor.ToString)


            Dim cmd5 As New SqlClient.SqlCommand("SELECT ISNULL([pro-pag],-1) AS [PRO-PAG] FROM [TablaProveedores] where [pro-nom] like '%MEFF%' and [pro-emp]=@EMPRESA", db)
            cmd5.Parameters.AddWithValue("@EMPRESA", CodigoEmpresa)
            If db.State = ConnectionState.Open Then Else db.Open()
            ' ISNULL turns a missing payment method into -1. The value is parsed as an integer, so
            ' a non-numeric column value raises an error for this file.
            Dim formapago As Integer = Integer.Parse(cmd5.ExecuteScalar.ToString)

            Dim cmdpro1 As New SqlClient.SqlCommand("SELECT [pro-CuentaProveedor] FROM [TablaProveedores] where [pro-nom] like '%MEFF%' and [pro-emp]=@EMPRESA", db)
            cmdpro1.Parameters.AddWithValue("@EMPRESA", CodigoEmpresa)
            If db.State = ConnectionState.Open Then Else db.Open()
            ' A NULL account comes back as DBNull, and its ToString gives an empty string, which
            ' is stored as Domiciliacion.
            Dim Domiciliacion As String = cmdpro1.ExecuteScalar.ToString


            ' The path is still empty when no remaining listed file existed. Nothing is counted or
            ' written for this pass.
            If rutaArchivoXML = "" Then Continue For

            ' The counter goes up before parsing, and goes back down when a later step of the file
            ' raises an error, so the final message counts only the files imported whole.
            fic = fic + 1

            Dim ds As New DataSet
            Dim lectorXML As New System.Xml.XmlTextReader(rutaArchivoXML)
            lectorXML.MoveToContent()
            ' The reader picks up the encoding from the file's declaration or byte order mark.
            ' When none is reported, UTF-8 is assumed for the full read below.
            Dim codificacionXML As System.Text.Encoding = lectorXML.Encoding
            lectorXML.Close()
            If codificacionXML Is Nothing Then codificacionXML = System.Text.Encoding.UTF8
            Dim contenidoXML As String = My.Computer.FileSystem.ReadAllText(rutaArchivoXML, codificacionXML)

            ' These text edits remove the SHA-1 Algorithm attribute and turn the 3.2 version
            ' marker and namespace into their 3.2.1 forms. The deserializer below then receives
            ' the same edited text that is written to disk.
            contenidoXML = contenidoXML.Replace("Algorithm=""http://www.w3.org/2000/09/xmldsig#sha1""", "")
            contenidoXML = contenidoXML.Replace("<SchemaVersion>3.2</SchemaVersion>", "<SchemaVersion>3.2.1</SchemaVersion>")
            contenidoXML = contenidoXML.Replace("http://www.facturae.es/Facturae/2009/v3.2/Facturae", "http://www.facturae.es/Facturae/2014/v3.2.1/Facturae")

            ' The source file is replaced by the edited text, so ReadXml below reads the edited
            ' version. A second import of the same file finds the edits already made.
            IO.File.Delete(rutaArchivoXML)

            ' Guarda Datos en nuevo fichero
            Dim objWriter As New System.IO.StreamWriter(rutaArchivoXML, False, If(TypeOf codificacionXML Is System.Text.UTF8Encoding, New System.Text.UTF8Encoding(False), codificacionXML))
            objWriter.WriteLine(contenidoXML)
            objWriter.Flush()
            objWriter.Close()
            objWriter.Dispose()
            objWriter = Nothing


            ' Genera DataSet
            ds.ReadXml(rutaArchivoXML, XmlReadMode.Auto)

            Dim Xhelp As New XmlHelper
            ' The typed object is deserialized from the in-memory text rather than the file.
            ' Header, dates, totals and taxes are taken from its first invoice, while the invoice
            ' lines come from the DataSet.
            Dim objfacturae As EFacturaEs.Facturae = Xhelp.Deserialize(New System.Xml.Serialization.XmlSerializer(New EFacturaEs.Facturae().GetType()), contenidoXML)

            Dim lineas As Integer = objfacturae.Invoices(0).TaxesOutputs.Count()

            ' Each date is first parsed from the DataSet and then overwritten by the object's
            ' value. Both parses run, so a missing table or an unparsable value in either source
            ' raises an error for this file.
            Dim installmentduedate As DateTime = DateTime.Parse(ds.Tables("Installment").Rows(0).Item("InstallmentDueDate").ToString)
            installmentduedate = DateTime.Parse(objfacturae.Invoices(0).PaymentDetails(0).InstallmentDueDate)

            Dim DesdeFecha As DateTime = DateTime.Parse(ds.Tables("InvoicingPeriod").Rows(0).Item("StartDate").ToString)
            DesdeFecha = DateTime.Parse(objfacturae.Invoices(0).InvoiceIssueData.InvoicingPeriod.StartDate)


            Dim HastaFecha As DateTime = DateTime.Parse(ds.Tables("InvoicingPeriod").Rows(0).Item("EndDate").ToString)
            HastaFecha = DateTime.Parse(objfacturae.Invoices(0).InvoiceIssueData.InvoicingPeriod.EndDate)

            ' EXTRAE LA SERIE, NÚMERO DE FACTURA
            Dim Serie As String = ds.Tables("InvoiceHeader").Rows(0).Item("InvoiceSeriesCode").ToString.Substring(0, 4)
            ' Serie keeps the first four characters of the series code. A code shorter than four
            ' characters raises an error and the file is marked failed.
            Serie = objfacturae.Invoices(0).InvoiceHeader.InvoiceSeriesCode.Substring(0, 4)

            Dim NroFactura As String = ds.Tables("InvoiceHeader").Rows(0).Item("InvoiceNumber").ToString
            NroFactura = objfacturae.Invoices(0).InvoiceHeader.InvoiceNumber

            Dim IssueDate As DateTime = DateTime.Parse(ds.Tables("InvoiceIssueData").Rows(0).Item("IssueDate").ToString)
            IssueDate = DateTime.Parse(objfacturae.Invoices(0).InvoiceIssueData.IssueDate)


            ' EXTRAE EL TOTAL DE LA FACTURA 
            Dim TotalFactura As Double = Double.Parse(ds.Tables("Installment").Rows(0).Item("InstallmentAmount").ToString.Replace(".", ","))
            ' Decimal points are turned into commas before parsing. The result is therefore right
            ' only under a culture whose decimal separator is a comma: "1234.56" becomes "1234,56"
            ' and parses as 1234.56.
            TotalFactura = Double.Parse(objfacturae.Invoices(0).PaymentDetails(0).InstallmentAmount.ToString.Replace(".", ","))

            Dim Liquidacion As String = "NO"

            ' Decide el Proceso que es según la serie AAC, sino es definido, (ORD->Ordinaria, REC->Rectificativa,...)
            Dim Proceso As String = "C"
            ' Proceso is "C" followed by the two characters at index 5 of the series code, parsed
            ' as an integer. For example, "ABCD-07X" gives "C7". A non-numeric pair gives "C0",
            ' and a code shorter than seven characters raises an error.
            If IsNumeric(ds.Tables("InvoiceHeader").Rows(0).Item("InvoiceSeriesCode").ToString.Substring(5, 2)) = True Then
                Proceso = Proceso & CStr(Integer.Parse(ds.Tables("InvoiceHeader").Rows(0).Item("InvoiceSeriesCode").ToString.Substring(5, 2)))
            Else
                Proceso = Proceso & "0"
            End If


            ' EXTRAE EL PERIODO
            Dim PeriodoAño As Integer = DesdeFecha.Year
            ' Both period parts come from the invoicing period start date. For example, a period
            ' starting 15 March gives month 3.
            Dim PeriodoMes As Integer = DesdeFecha.Month

            Dim TipoFactura As String = "O"

            Dim ConceptoFactura As String = ""


            ' PARA LAS LINEAS PODEMOS CONTAR CUANTOS TAXOUTPUT HAY PARA DECIDIR CUANTOS CICLOES HACER 
            Dim contadorIva As Integer = 0
            Dim Base1 As Double = 0.0
            Dim Base2 As Double = 0.0
            Dim Base3 As Double = 0.0
            Dim porcentajeIva1 As Double = 0.0
            Dim porcentajeIva2 As Double = 0.0
            Dim porcentajeIva3 As Double = 0.0
            Dim ImporteIva1 As Double = 0.0
            Dim ImporteIva2 As Double = 0.0
            Dim ImporteIva3 As Double = 0.0

            Dim BaseIE As Double = 0.0
            Dim PorcentajeIE As Double = 0.0
            Dim CuotaIE As Double = 0.0


            ' Taxes are assigned by position, and any taxes after the third are ignored. Item05
            ' taxes go into the IE fields. Other taxes fill slots 1, 2 and 3 as the cases below
            ' decide.
            Dim NroImpuestos As Integer = objfacturae.Invoices(0).TaxesOutputs.Count
            For nImp = 0 To NroImpuestos - 1

                Select Case nImp
                    Case 0
                        ' At position 0, an Item05 tax gets its percentage computed rather than
                        ' read. For example, base 200 and quota 10.23 give 10.23 / 200 * 100 =
                        ' 5.115, rounded to six decimals. A zero base or quota gives 0 instead of
                        ' a division.
                        If objfacturae.Invoices(0).TaxesOutputs(nImp).TaxTypeCode = EFacturaEs.TaxTypeCodeType.Item05 Then
                            'ENTRA BASE IMPONIBLE 
                            BaseIE = Double.Parse(objfacturae.Invoices(0).TaxesOutputs(nImp).TaxableBase.TotalAmount.ToString.Replace(".", ","))
                            CuotaIE = Double.Parse(objfacturae.Invoices(0).TaxesOutputs(nImp).TaxAmount.TotalAmount.ToString.Replace(".", ","))
                            If BaseIE = 0 Or CuotaIE = 0 Then
                                PorcentajeIE = 0
                            Else
                                PorcentajeIE = Math.Round(Double.Parse(CuotaIE / BaseIE) * 100, 6)
                            End If
                        Else ' Si no es tipo electricidad, carga como aparezca
                            Base1 = Double.Parse(objfacturae.Invoices(0).TaxesOutputs(nImp).TaxableBase.TotalAmount.ToString.Replace(".", ","))
                            porcentajeIva1 = Double.Parse(objfacturae.Invoices(0).TaxesOutputs(nImp).TaxRate.ToString.Replace(".", ","))
                            ImporteIva1 = Double.Parse(objfacturae.Invoices(0).TaxesOutputs(nImp).TaxAmount.TotalAmount.ToString.Replace(".", ","))

                        End If
                    Case 1

                        ' Inserta otras lineas electricidad
                        If objfacturae.Invoices(0).TaxesOutputs(nImp).TaxTypeCode = EFacturaEs.TaxTypeCodeType.Item05 Then
                            BaseIE = Double.Parse(objfacturae.Invoices(0).TaxesOutputs(nImp).TaxableBase.TotalAmount.ToString.Replace(".", ","))
                            PorcentajeIE = Double.Parse(objfacturae.Invoices(0).TaxesOutputs(nImp).TaxRate.ToString.Replace(".", ","))
                            CuotaIE = Double.Parse(objfacturae.Invoices(0).TaxesOutputs(nImp).TaxAmount.TotalAmount.ToString.Replace(".", ","))
                        Else ' Si no es tipo electricidad, carga como aparezca
                            If Base1 = 0 Then
                                Base1 = Double.Parse(objfacturae.Invoices(0).TaxesOutputs(nImp).TaxableBase.TotalAmount.ToString.Replace(".", ","))
                                porcentajeIva1 = Double.Parse(objfacturae.Invoices(0).TaxesOutputs(nImp).TaxRate.ToString.Replace(".", ","))
                                ImporteIva1 = Double.Parse(objfacturae.Invoices(0).TaxesOutputs(nImp).TaxAmount.TotalAmount.ToString.Replace(".", ","))
                            Else
                                Base2 = Double.Parse(objfacturae.Invoices(0).TaxesOutputs(nImp).TaxableBase.TotalAmount.ToString.Replace(".", ","))
                                porcentajeIva2 = Double.Parse(objfacturae.Invoices(0).TaxesOutputs(nImp).TaxRate.ToString.Replace(".", ","))
                                ImporteIva2 = Double.Parse(objfacturae.Invoices(0).TaxesOutputs(nImp).TaxAmount.TotalAmount.ToString.Replace(".", ","))
                            End If

                        End If

                    ' Position 2 always fills slot 3, whatever its tax type.
                    Case 2
                        Base3 = Double.Parse(objfacturae.Invoices(0).TaxesOutputs(nImp).TaxableBase.TotalAmount.ToString.Replace(".", ","))
                        porcentajeIva3 = Double.Parse(objfacturae.Invoices(0).TaxesOutputs(nImp).TaxRate.ToString.Replace(".", ","))
                        ImporteIva3 = Double.Parse(objfacturae.Invoices(0).TaxesOutputs(nImp).TaxAmount.TotalAmount.ToString.Replace(".", ","))
                    Case Else
                End Select
            Next

            ' Compras
            Dim Importe1 As Double
            Dim Importe2 As Double
            Dim Importe3 As Double

            ' Importe1 is base 1 plus its tax. For example, base 100 at 21 gives 100 + 100 * 21 /
            ' 100 = 121. Only slot 1 produces an amount here.
            Importe1 = Base1 + Base1 * porcentajeIva1 / 100
            Importe2 = 0
            Importe3 = 0

            '--------------------------
            ' Cargamos los datos
            '-------------------------
            Dim CMD3 As SqlCommand
            Dim SDA3 As SqlDataAdapter
            Dim DBC3 As SqlCommandBuilder
            Dim DT3 As DataTable

            ' The header is loaded by company, supplier, series and number. Re-importing the same
            ' invoice therefore updates its existing row instead of adding a second one.
            CMD3 = New SqlCommand("SELECT * FROM POOLCOMPRASFACTURASDATOS " +
                                "WHERE EMPRESA=@EMPRESA AND SERIE=@SERIE AND " +
                                "PROVEEDOR=@PROVEEDOR AND NUMEROFACTURA=@NUMEROFACTURA", db)
            CMD3.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            CMD3.Parameters.Add("@PROVEEDOR", SqlDbType.Int).Value = codigoproveedor
            CMD3.Parameters.Add("@SERIE", SqlDbType.NVarChar).Value = Serie
            CMD3.Parameters.Add("@NUMEROFACTURA", SqlDbType.NVarChar).Value = NroFactura
            SDA3 = New SqlDataAdapter(CMD3)
            ' The command builder derives the insert, update and delete commands from the SELECT.
            ' This requires the table to have a primary key or unique column among the selected
            ' columns.
            DBC3 = New SqlCommandBuilder(SDA3)
            DT3 = New DataTable

            SDA3.Fill(DT3)
            SDA3.InsertCommand = DBC3.GetInsertCommand()
            SDA3.UpdateCommand = DBC3.GetUpdateCommand()
            SDA3.DeleteCommand = DBC3.GetDeleteCommand()

            Dim NEWROW3 As DataRow
            ' When no header exists yet, a new row is created with only the key columns filled.
            ' Every later assignment then targets Rows(0), whether that row is new or existing.
            If DT3.Rows.Count = 0 Then

                NEWROW3 = DT3.NewRow
                NEWROW3("Empresa") = CodigoEmpresa
                NEWROW3("Proveedor") = codigoproveedor
                NEWROW3("Serie") = Serie
                NEWROW3("NumeroFactura") = NroFactura

                DT3.Rows.Add(NEWROW3)
            End If

            DT3.Rows(0)("FechaFactura") = IssueDate
            DT3.Rows(0)("DesdeFecha") = DesdeFecha
            DT3.Rows(0)("HastaFecha") = HastaFecha
            DT3.Rows(0)("FormaPago") = formapago
            DT3.Rows(0)("Domiciliacion") = Domiciliacion
            DT3.Rows(0)("Vencimiento") = installmentduedate
            DT3.Rows(0)("TotalFactura") = TotalFactura
            DT3.Rows(0)("NumeroRecibo") = 0
            DT3.Rows(0)("Observaciones") = ""
            DT3.Rows(0)("TipoFactura") = TipoFactura
            ' Each imported header is stored with CompraLiquidacion "L", Traspasado "NO",
            ' NumeroRecibo 0 and TipoEnergia "E".
            DT3.Rows(0)("CompraLiquidacion") = "L"
            DT3.Rows(0)("PeriodoAño") = DesdeFecha.Year
            DT3.Rows(0)("PeriodoMes") = DesdeFecha.Month
            DT3.Rows(0)("Proceso") = Proceso
            DT3.Rows(0)("Traspasado") = Liquidacion

            ' Asigna los valores 
            DT3.Rows(0)("Base1") = Base1
            DT3.Rows(0)("Base2") = Base2
            DT3.Rows(0)("Base3") = Base3
            DT3.Rows(0)("PorcentajeIVA1") = porcentajeIva1
            DT3.Rows(0)("PorcentajeIVA2") = porcentajeIva2
            DT3.Rows(0)("PorcentajeIVA3") = porcentajeIva3
            DT3.Rows(0)("ImporteIVA1") = ImporteIva1
            DT3.Rows(0)("ImporteIVA2") = ImporteIva2
            DT3.Rows(0)("ImporteIVA3") = ImporteIva3
            DT3.Rows(0)("Importe1") = Importe1
            DT3.Rows(0)("Importe2") = Importe2
            DT3.Rows(0)("Importe3") = Importe3

            DT3.Rows(0)("BaseIE") = BaseIE
            DT3.Rows(0)("PorcentajeIE") = PorcentajeIE
            DT3.Rows(0)("CuotaIE") = CuotaIE
            DT3.Rows(0)("TipoEnergia") = "E"
            ' A file that already failed during parsing or tax handling is skipped here, before
            ' anything is written to the database.
            If flag Then fic = fic - 1 : Continue For

            ' The header is saved before the lines are written. The row is updated again at the
            ' end with the energy totals and line sum once the lines are known.
            SDA3.Update(DT3)

            '---------------------------
            ' Cargar Factura
            '---------------------------
            Dim dblImporteLinea As Double = 0
            '-----------------------------------
            ' Carga Líneas
            '-----------------------------------
            Dim CMD4 As SqlCommand
            Dim SDA4 As SqlDataAdapter
            Dim DT4 As DataTable

            ' CMD4 is built once per file and reused for every line. The key parameters keep the
            ' same values throughout, and only the line parameters change on each iteration.
            CMD4 = New SqlCommand("INSERT INTO POOLCOMPRASFACTURASLINEAS " +
                    "(EMPRESA, PROVEEDOR, SERIE, NUMEROFACTURA, LINEA, " +
                    "CONCEPTO, ENERGIAMWH, PRECIO, IMPORTE, CODIGOCONTABLE) " +
                    "VALUES (@EMPRESA,@PROVEEDOR,@SERIE,@NUMEROFACTURA,@LINEA," +
                    "@CONCEPTO,@ENERGIAMWH,@PRECIO,@IMPORTE,@CODIGOCONTABLE)",
                     db)

            'LA BORRAMOS PORQUE YA EXISTE, EN CASO DE NUEVA SE BORRARA LA NADA, EN CASO DE RE IMPORTAR, SE BORRA PARA VOLVER A CARGAR TODO
            CMD4.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            CMD4.Parameters.Add("@PROVEEDOR", SqlDbType.Int).Value = codigoproveedor
            CMD4.Parameters.Add("@SERIE", SqlDbType.NVarChar).Value = Serie
            CMD4.Parameters.Add("@NUMEROFACTURA", SqlDbType.NVarChar).Value = NroFactura

            Dim CMD700 As SqlCommand
            ' The DELETE runs before any inserts. A re-import therefore leaves exactly the lines
            ' of the current file, with no duplicate line numbers.
            CMD700 = New SqlCommand("DELETE FROM POOLCOMPRASFACTURASLINEAS WHERE " +
                                     "EMPRESA=@EMPRESA AND SERIE=@SERIE AND PROVEEDOR=@PROVEEDOR AND " +
                                     "NUMEROFACTURA=@NUMEROFACTURA", db)
            CMD700.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            CMD700.Parameters.Add("@PROVEEDOR", SqlDbType.Int).Value = codigoproveedor
            CMD700.Parameters.Add("@SERIE", SqlDbType.NVarChar).Value = Serie
            CMD700.Parameters.Add("@NUMEROFACTURA", SqlDbType.NVarChar).Value = NroFactura
            If db.State = ConnectionState.Open Then Else db.Open()
            CMD700.ExecuteNonQuery()
            '------------------- fin borrado --------------------


            CMD4.Parameters.Add("@LINEA", SqlDbType.Int)
            CMD4.Parameters.Add("@CONCEPTO", SqlDbType.NVarChar)
            CMD4.Parameters.Add("@ENERGIAMWH", SqlDbType.Float)
            CMD4.Parameters.Add("@PRECIO", SqlDbType.Float)
            CMD4.Parameters.Add("@IMPORTE", SqlDbType.Float)
            CMD4.Parameters.Add("@CODIGOCONTABLE", SqlDbType.NVarChar)

            Dim Coeficiente As Integer = 1
            Dim Vendida As Boolean = False
            Dim TotalEnergia As Double = 0

            ' Lines are read from every InvoiceLine row of the DataSet and numbered from 1 in
            ' document order.
            For j = 0 To ds.Tables("InvoiceLine").Rows.Count - 1

                Dim linea As Integer = j + 1
                Dim Concepto As String = ""
                Concepto = ds.Tables("InvoiceLine").Rows(j).Item("ItemDescription").ToString

                ' si hay algo entre parentesis se lo asigna a Concepto
                Dim pos As Integer = Concepto.IndexOf("(")
                Dim pos2 As Integer = Concepto.IndexOf(")")
                If pos <> -1 AndAlso pos2 <> -1 Then
                    Concepto = Concepto.Substring(pos + 1, (pos2 - (pos + 1)))
                End If
                ' The concept is cut to its first 10 characters; a shorter one is kept whole.
                ' For example, "ABCDEFGHIJKL" gives "ABCDEFGHIJ". A description containing
                ' "interés" (matched by case) becomes INTDEM instead.
                If Concepto.IndexOf("interés") = -1 Then
                    If Concepto.Length > 10 Then Concepto = Concepto.Substring(0, 10)
                Else
                    Concepto = "INTDEM"
                End If

                ' Codigo Contable de Conceptos
                Dim CodigoContable As String = ""

                ' The accounting code is looked up by the shortened concept. A concept with no
                ' matching row, or with a NULL code, is stored with an empty code.
                Dim cmd As New SqlCommand("SELECT TOP 1 ISNULL(CODIGOCONTABLE,'') AS CODIGOCONTABLE FROM [PoolCompraEnergiaConceptos] WHERE EMPRESA=@EMPRESA AND CONCEPTO=@CONCEPTO", db)
                cmd.Parameters.AddWithValue("@EMPRESA", CodigoEmpresa)
                cmd.Parameters.Add("@CONCEPTO", SqlDbType.NVarChar).Value = Concepto
                Dim da As New SqlDataAdapter(cmd)
                Dim dt As New DataTable
                da.Fill(dt)

                If dt.Rows.Count = 0 Then
                    CodigoContable = ""
                Else
                    CodigoContable = dt.Rows(0).Item("CODIGOCONTABLE").ToString
                End If

                CMD4.Parameters("@CODIGOCONTABLE").Value = CodigoContable
                ' fin codigo contable
                Dim EnergiaMWH As Double = Double.Parse(ds.Tables("InvoiceLine").Rows(j).Item("Quantity").ToString.Replace(".", ","))
                ' TotalEnergia sums the quantities of all lines of the file. It is stored later as
                ' either sold or bought energy.
                TotalEnergia = TotalEnergia + EnergiaMWH

                Dim Precio As Double = Double.Parse(ds.Tables("InvoiceLine").Rows(j).Item("UnitPriceWithoutTax").ToString.Replace(".", ","))
                Dim Importe As Double = Double.Parse(ds.Tables("InvoiceLine").Rows(j).Item("TotalCost").ToString.Replace(".", ","))
                CMD4.Parameters("@LINEA").Value = linea
                CMD4.Parameters("@CONCEPTO").Value = Concepto

                ' A line whose concept is exactly "EV" marks the whole invoice as sold energy.
                ' This affects EnergiaVendida and CargoAbono below.
                If Concepto = "EV" Then
                    Vendida = True
                    Coeficiente = 1
                End If

                CMD4.Parameters("@ENERGIAMWH").Value = EnergiaMWH * Coeficiente
                CMD4.Parameters("@PRECIO").Value = Precio
                CMD4.Parameters("@IMPORTE").Value = Importe * Coeficiente

                ' dblImporteLinea accumulates the stored line amounts. It is saved as SumaImportes
                ' and can replace the invoice total further down.
                dblImporteLinea = dblImporteLinea + (Importe * Coeficiente)

                ' Once an error has been flagged, no more lines are inserted. Lines that were
                ' already inserted stay in the table.
                If flag Then Exit For
                If db.State = ConnectionState.Open Then Else db.Open()
                CMD4.ExecuteNonQuery()

            Next
            ' A file that failed while writing its lines is not counted. Its header stays as
            ' written at the first update.
            If flag Then fic = fic - 1 : Continue For


            ' Only one of the two energy columns receives the total, and the other is set to 0.
            If Vendida = True Then
                DT3.Rows(0)("EnergiaVendida") = TotalEnergia
                DT3.Rows(0)("EnergiaComprada") = 0
            Else
                DT3.Rows(0)("EnergiaComprada") = TotalEnergia
                DT3.Rows(0)("EnergiaVendida") = 0
            End If


            DT3.Rows(0)("Base1") = Base1 * Coeficiente
            DT3.Rows(0)("Base2") = Base2 * Coeficiente
            DT3.Rows(0)("Base3") = Base3 * Coeficiente
            DT3.Rows(0)("ImporteIVA1") = ImporteIva1 * Coeficiente
            DT3.Rows(0)("ImporteIVA2") = ImporteIva2 * Coeficiente
            DT3.Rows(0)("ImporteIVA3") = ImporteIva3 * Coeficiente
            DT3.Rows(0)("Importe1") = Importe1 * Coeficiente
            DT3.Rows(0)("Importe2") = Importe2 * Coeficiente
            DT3.Rows(0)("Importe3") = Importe3 * Coeficiente
            DT3.Rows(0)("SumaImportes") = dblImporteLinea


            ' The total is recomputed from the three gross amounts. When they sum to 0, for
            ' example when the only tax is Item05 so that Base1 stays 0, TotalFactura becomes the
            ' sum of line amounts. Otherwise it keeps the installment amount.
            Dim totalcalculado = Double.Parse(DT3.Rows(0).Item("importe1")) + Double.Parse(DT3.Rows(0).Item("importe2")) + Double.Parse(DT3.Rows(0).Item("importe3"))
            If totalcalculado = 0 Then
                DT3.Rows(0)("TotalFactura") = dblImporteLinea
            Else
                DT3.Rows(0)("TotalFactura") = TotalFactura
            End If

            ' CargoAbono is "V" when an EV line was found and "C" otherwise.
            If Vendida = False Then
                DT3.Rows(0)("CargoAbono") = "C"
            Else
                DT3.Rows(0)("CargoAbono") = "V"
            End If

            ' The first update has already accepted the row's changes, so this call sends an
            ' UPDATE with the totals set after the lines.
            SDA3.Update(DT3)
            If flag Then fic = fic - 1

        Next


        ' The message reports fic, which counts files that reached parsing minus those flagged as
        ' failed.
        MessageBox.Show("Proceso Completado. Se importaron " + CStr(fic) + " facturas.", "Welnerio")
        PanelImportacion.Visible = False
        pbrImportacion.Value = 0

        Exit Sub
salir:
        ' Resume Next continues with the statement after the one that failed. flag marks the
        ' file as failed, so it stops before its next write, is not counted, and the loop goes on.
        MessageBox.Show(Err.Description, "Welnerio")
        ' Because flag stays set until the next file begins, every later check in the current pass
        ' sees the failure.
        flag = True
        Resume Next


    End Sub


End Class
