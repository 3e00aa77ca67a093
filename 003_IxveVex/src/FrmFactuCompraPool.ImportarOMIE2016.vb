' Imports a folder of electronic invoices in the Facturae XML format and stores each one as a
' purchase invoice header row plus its line rows in SQL Server tables; it also holds keyboard and
' selection handlers of the import form. The import method lists the top-level .xml files in the
' form's file list box. For each file it looks up the supplier code, payment method and bank
' account of the company's supplier whose name matches a fixed LIKE pattern. It then cleans and
' rewrites the XML file, deserializes it, fills the header, replaces the invoice's lines and
' updates the header again with totals worked out from those lines. Every query runs on the shared
' connection db, opened on demand before each use and filtered by CodigoEmpresa. The KeyPress
' handlers move focus along fixed chains of text boxes on Enter and filter typed characters
' through compruebaNumero.
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports IxveVex.EFacturaEs

Partial Public Class FrmFactuCompraPool
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The count reported at the end goes up for each existing file and goes back down when an
    ''' error is flagged at one of the three checks that follow the header preparation.
    ''' </summary>
    Public Sub ImportarFacturasXML_OMIE_2016(ruta As String)
        ' Any error shows its message and then resumes at the statement after the one that failed.
        ' It also sets LineaError, so a file that fails partway stops before its next write, is not
        ' counted, and the loop moves on.
        On Error GoTo Salir
        Dim fichero As String
        Dim facturas As Integer
        facturas = 0

        lbFicherosLocales.Items.Clear()

        ' Only the top level of ruta is searched. The list box doubles as the work list, so the
        ' loop below reads each path back from its items.
        For Each fichero In My.Computer.FileSystem.GetFiles _
            (ruta, FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
            lbFicherosLocales.Items.Add(fichero)
        Next

        ' An empty folder ends the import silently, without the completion message, and leaves the
        ' progress panel as it was.
        If lbFicherosLocales.Items.Count = 0 Then Exit Sub

        Dim LineaError As Boolean = False


        Dim filas As Integer
        filas = lbFicherosLocales.Items.Count
        ' The bar gets one step per listed file, and Value is set to i + 1 so that the last file
        ' fills it.
        pbrImportacion.Maximum = filas

        For i As Integer = 0 To lbFicherosLocales.Items.Count - 1

            pbrImportacion.Value = i + 1
            pbrImportacion.Refresh()

            ' Reset for each file, so a flag raised by one file does not skip the next one.
            LineaError = False

            Dim FileComprobar As Integer = 0
            Dim FileExiste As String = ""

            ' A listed path may no longer exist. The Do loop then advances i itself to the next
            ' path that still exists, so the skipped entries are not revisited and the next pass
            ' resumes after the file found. If none remains, i reaches the item count, FileExiste
            ' stays empty and nothing is imported on this pass.
            If System.IO.File.Exists(lbFicherosLocales.Items(i).ToString) Then
                FileExiste = lbFicherosLocales.Items(i).ToString
            Else
                Dim salir As Boolean = False
                Do While salir = False AndAlso i < lbFicherosLocales.Items.Count
                    If System.IO.File.Exists(lbFicherosLocales.Items(i).ToString) Then
                        FileExiste = lbFicherosLocales.Items(i).ToString
                        salir = True
                        Exit Do
                    Else
                        i = i + 1
                    End If
                Loop
            End If

            'tomo datos de insercion de la propia empresa
            Dim cmdProveedor As New SqlCommand("SELECT [pro-cod] FROM [TablaProveedores] where [pro-nom] like '%OMIE%' and [pro-emp]=@EMPRESA", db)
            cmdProveedor.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            If db.State <> ConnectionState.Open Then db.Open()
            Dim ProvDefec As Integer
            ' The three supplier lookups run again for every file with the same filter. If several
            ' suppliers match, each scalar takes the first row returned, and no ORDER BY fixes
            ' which row that is. With no match, or a null code, the file is skipped without being
            ' counted or touched.
            Dim resultadoProveedor As Object = cmdProveedor.ExecuteScalar
            If resultadoProveedor Is Nothing OrElse resultadoProveedor Is DBNull.Value Then Continue For
            ProvDefec = Integer.Parse(resultadoProveedor.ToString)

            ' ISNULL returns a null payment method as -1, so Integer.Parse receives a number
            ' rather than an empty string.
            Dim cmdFormaPago As New SqlCommand("SELECT ISNULL([pro-pag],-1) AS [PRO-PAG] FROM [TablaProveedores] where [pro-nom] like '%OMIE%' and [pro-emp]=@EMPRESA", db)
            cmdFormaPago.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            If db.State <> ConnectionState.Open Then db.Open()
            Dim FormaPago As Integer
            FormaPago = Integer.Parse(cmdFormaPago.ExecuteScalar.ToString)

            Dim cmdDomiciliacion As New SqlCommand("SELECT [pro-CuentaProveedor] FROM [TablaProveedores] where [pro-nom] like '%OMIE%' and [pro-emp]=@EMPRESA", db)
            cmdDomiciliacion.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            If db.State <> ConnectionState.Open Then db.Open()
            Dim Domiciliacion As String
            ' A null account becomes an empty string through DBNull's ToString and is stored that
            ' way.
            Domiciliacion = cmdDomiciliacion.ExecuteScalar.ToString

            If FileExiste <> "" Then
                ' Counted here, before any parsing; the LineaError checks below subtract it again.
                facturas = facturas + 1

                Dim ds As New DataSet
                'read xml
                Dim XmlString As String

                ' The reader is opened only to learn the encoding declared by the file, which is
                ' known once MoveToContent has read the declaration. When no encoding is reported,
                ' UTF-8 is assumed.
                Dim lectorXML As New System.Xml.XmlTextReader(FileExiste)
                lectorXML.MoveToContent()
                Dim codificacionXML As System.Text.Encoding = lectorXML.Encoding
                lectorXML.Close()
                If codificacionXML Is Nothing Then codificacionXML = System.Text.Encoding.UTF8
                XmlString = My.Computer.FileSystem.ReadAllText(FileExiste, codificacionXML)
                'quitando contactdetails
                XmlString = XmlString.Replace("<RegistrationData />", "")
                ' Empty RegistrationData and ContactDetails elements are removed only by exact
                ' text match, so an element with content or with different spacing stays.
                XmlString = XmlString.Replace("<ContactDetails />", "")
                'quitando firma
                Dim PosFirma As Integer
                PosFirma = XmlString.IndexOf("<ds:Signature")
                ' Everything from the signature element onward is dropped and the root closing tag
                ' is appended. For example, '<fe:Facturae ...>...<ds:Signature
                ' ...>...</fe:Facturae>' becomes '<fe:Facturae ...>...</fe:Facturae>'.
                If PosFirma <> -1 Then XmlString = XmlString.Substring(0, PosFirma) & "</fe:Facturae>"
                ' The file on disk is replaced by the cleaned text, so its signature is gone from
                ' it afterwards. UTF-8 is written without a byte order mark, any other encoding is
                ' reused as read, and WriteLine adds a trailing newline.
                System.IO.File.Delete(FileExiste)
                Dim sw As New System.IO.StreamWriter(FileExiste, False, If(TypeOf codificacionXML Is System.Text.UTF8Encoding, New System.Text.UTF8Encoding(False), codificacionXML))
                sw.WriteLine(XmlString)
                sw.Flush()
                sw.Close()
                sw.Dispose()
                sw = Nothing
                'fin eliminar
                ds.ReadXml(FileExiste, XmlReadMode.Auto)

                ' The DataSet was loaded from the rewritten file with an inferred schema, which
                ' gives one table per element name (Installment, InvoicingPeriod, InvoiceHeader,
                ' InvoiceIssueData, InvoiceLine). Its values are read first and then replaced by
                ' the same fields from the deserialized object, but a missing table or row still
                ' raises an error that goes to the handler.
                Dim helper As New XmlHelper()
                Dim s1 As New XmlSerializer(New EFacturaEs.Facturae().GetType())
                ' The serializer is built for the Facturae type and fed the cleaned string rather
                ' than the file. Only the first invoice of the document, Invoices(0), is used
                ' below.
                Dim f2 = CType(helper.Deserialize(s1, XmlString), EFacturaEs.Facturae)

                ' NumeroBases is the number of tax entries; the Select below uses at most the
                ' first three.
                Dim NumeroBases As Integer = Enumerable.Count(f2.Invoices(0).TaxesOutputs)

                Dim FechaVen As Date = Date.Parse(ds.Tables("Installment").Rows(0).Item("InstallmentDueDate").ToString)
                FechaVen = Date.Parse(f2.Invoices(0).PaymentDetails(0).InstallmentDueDate)
                Dim FechaIni As Date = Date.Parse(ds.Tables("InvoicingPeriod").Rows(0).Item("StartDate").ToString)
                FechaIni = Date.Parse(f2.Invoices(0).InvoiceIssueData.InvoicingPeriod.StartDate)
                Dim FechaFin As Date = Date.Parse(ds.Tables("InvoicingPeriod").Rows(0).Item("EndDate").ToString)
                FechaFin = Date.Parse(f2.Invoices(0).InvoiceIssueData.InvoicingPeriod.EndDate)
                ' The series is cut to its first four characters, so a code shorter than four
                ' characters makes Substring throw and goes to the handler.
                Dim Serie As String = ds.Tables("InvoiceHeader").Rows(0).Item("InvoiceSeriesCode").ToString.Substring(0, 4)
                Serie = f2.Invoices(0).InvoiceHeader.InvoiceSeriesCode.Substring(0, 4)
                Dim Numero As String = ds.Tables("InvoiceHeader").Rows(0).Item("InvoiceNumber").ToString
                Numero = f2.Invoices(0).InvoiceHeader.InvoiceNumber
                Dim FechaDoc As Date = Date.Parse(ds.Tables("InvoiceIssueData").Rows(0).Item("IssueDate").ToString)
                FechaDoc = Date.Parse(f2.Invoices(0).InvoiceIssueData.IssueDate)
                ' Amounts are turned into text and every dot is replaced with a comma before
                ' Double.Parse, which uses the current culture. This matches a culture whose
                ' decimal separator is the comma, the same separator the IE text boxes below
                ' produce.
                Dim TotalFactura As Double = Double.Parse(ds.Tables("Installment").Rows(0).Item("InstallmentAmount").ToString.Replace(".", ","))
                TotalFactura = Double.Parse(f2.Invoices(0).PaymentDetails(0).InstallmentAmount.ToString.Replace(".", ","))

                Dim RecEmi As String = "NO"
                Dim Proceso As String = ""
                Dim Ano As Integer = FechaIni.Year
                Dim Mes As Integer = FechaIni.Month
                Dim TipoFactura As String = "O"
                Dim NumeroRecibo As String = ""
                Dim OrdenCliente As Integer = 0

                Dim Liquidador As String
                ' The buyer party's Item is converted to a legal entity, and its trade name goes
                ' into Liquidador. A buyer given as another party type fails the conversion and
                ' goes through the handler.
                Dim ecs As EFacturaEs.LegalEntityType = f2.Parties.BuyerParty.Item
                Liquidador = ecs.TradeName


                Dim Base1, Base2, Base3 As Double
                Dim BaseIVA1, BaseIVA2, BaseIVA3 As Double
                Dim ImporteIVA1, ImporteIVA2, ImporteIVA3 As Double
                Dim PorcentajeIVA1, PorcentajeIVA2, PorcentajeIVA3 As Double
                Dim BaseIE As Double
                Dim CuotaIE As Double
                Dim PorcentajeIE As Double

                ' All tax slots start at zero for each file, so any slot left unfilled is stored
                ' as 0.
                Base1 = 0
                Base2 = 0
                Base3 = 0
                BaseIVA1 = 0
                BaseIVA2 = 0
                BaseIVA3 = 0
                ImporteIVA1 = 0
                ImporteIVA2 = 0
                ImporteIVA3 = 0
                PorcentajeIVA1 = 0
                PorcentajeIVA2 = 0
                PorcentajeIVA3 = 0

                BaseIE = 0
                CuotaIE = 0
                PorcentajeIE = 0

                ' Tax entries fill fixed slots by position. Item07 entries at positions 0 or 1 go
                ' to the IE fields. Other entries go to slot 1 at position 0; at position 1 they
                ' go to slot 1 if it is still zero, otherwise to slot 2. Position 2 always goes to
                ' slot 3 whatever its type, and positions past 2 are ignored. Example: [Item07,
                ' IVA 21% on 100] gives BaseIE from the first entry and Base1 = 100 with
                ' PorcentajeIVA1 = 21 from the second.
                For g = 0 To NumeroBases - 1 Step 1
                    Select Case g
                        Case 0
                            If f2.Invoices(0).TaxesOutputs(g).TaxTypeCode = EFacturaEs.TaxTypeCodeType.Item07 Then
                                BaseIE = Double.Parse(f2.Invoices(0).TaxesOutputs(g).TaxableBase.TotalAmount.ToString.Replace(".", ","))
                                PorcentajeIE = Double.Parse(f2.Invoices(0).TaxesOutputs(g).TaxRate.ToString.Replace(".", ","))
                                CuotaIE = Double.Parse(f2.Invoices(0).TaxesOutputs(g).TaxAmount.TotalAmount.ToString.Replace(".", ","))
                            Else
                                Base1 = Double.Parse(f2.Invoices(0).TaxesOutputs(g).TaxableBase.TotalAmount.ToString.Replace(".", ","))
                                PorcentajeIVA1 = Double.Parse(f2.Invoices(0).TaxesOutputs(g).TaxRate.ToString.Replace(".", ","))
                                ImporteIVA1 = Double.Parse(f2.Invoices(0).TaxesOutputs(g).TaxAmount.TotalAmount.ToString.Replace(".", ","))
                            End If

                        Case 1
                            If f2.Invoices(0).TaxesOutputs(g).TaxTypeCode = EFacturaEs.TaxTypeCodeType.Item07 Then
                                BaseIE = Double.Parse(f2.Invoices(0).TaxesOutputs(g).TaxableBase.TotalAmount.ToString.Replace(".", ","))
                                PorcentajeIE = Double.Parse(f2.Invoices(0).TaxesOutputs(g).TaxRate.ToString.Replace(".", ","))
                                CuotaIE = Double.Parse(f2.Invoices(0).TaxesOutputs(g).TaxAmount.TotalAmount.ToString.Replace(".", ","))
                            Else
                                ' A zero Base1 here means position 0 was the IE entry, or a non-IE
                                ' entry with a zero base, which this entry then overwrites.
                                If Base1 = 0 Then
                                    Base1 = Double.Parse(f2.Invoices(0).TaxesOutputs(g).TaxableBase.TotalAmount.ToString.Replace(".", ","))
                                    PorcentajeIVA1 = Double.Parse(f2.Invoices(0).TaxesOutputs(g).TaxRate.ToString.Replace(".", ","))
                                    ImporteIVA1 = Double.Parse(f2.Invoices(0).TaxesOutputs(g).TaxAmount.TotalAmount.ToString.Replace(".", ","))
                                Else
                                    Base2 = Double.Parse(f2.Invoices(0).TaxesOutputs(g).TaxableBase.TotalAmount.ToString.Replace(".", ","))
                                    PorcentajeIVA2 = Double.Parse(f2.Invoices(0).TaxesOutputs(g).TaxRate.ToString.Replace(".", ","))
                                    ImporteIVA2 = Double.Parse(f2.Invoices(0).TaxesOutputs(g).TaxAmount.TotalAmount.ToString.Replace(".", ","))
                                End If
                            End If


                        Case 2
                            Base3 = Double.Parse(f2.Invoices(0).TaxesOutputs(g).TaxableBase.TotalAmount.ToString.Replace(".", ","))
                            PorcentajeIVA3 = Double.Parse(f2.Invoices(0).TaxesOutputs(g).TaxRate.ToString.Replace(".", ","))
                            ImporteIVA3 = Double.Parse(f2.Invoices(0).TaxesOutputs(g).TaxAmount.TotalAmount.ToString.Replace(".", ","))

                    End Select

                Next

                ' Gross amounts are computed from base and rate rather than taken from the tax
                ' amounts: a base of 100 at 21 gives 100 + 2100 / 100 = 121. Importe3 is set to 0
                ' here, so slot 3 contributes no gross amount even when Base3 is filled.
                Dim Importe1 As Double = Base1 + (Base1 * PorcentajeIVA1) / 100
                Dim Importe2 As Double = Base2 + (Base2 * PorcentajeIVA2) / 100
                Dim Importe3 As Double = 0

                ''''''''''''''''''''''''''''''''
                'insertando cabecera
                ''''''''''''''''''''''''''''''''
                Dim cmdInsertCabecera As New SqlCommand("SELECT * FROM POOLCOMPRASFACTURASDATOS WHERE EMPRESA=@EMPRESA AND SERIE=@SERIE AND PROVEEDOR=@PROVEEDOR AND NUMEROFACTURA=@NUMEROFACTURA", db)
                ' The header row is found by company, supplier, series and number, so re-importing
                ' the same invoice updates its row instead of adding another. SqlCommandBuilder
                ' derives its update and delete commands from this SELECT, which requires a
                ' primary key or unique column among the selected ones.
                cmdInsertCabecera.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                cmdInsertCabecera.Parameters.Add("@PROVEEDOR", SqlDbType.Int).Value = ProvDefec
                cmdInsertCabecera.Parameters.Add("@SERIE", SqlDbType.NVarChar).Value = Serie
                cmdInsertCabecera.Parameters.Add("@NUMEROFACTURA", SqlDbType.NVarChar).Value = Numero
                Dim dp As New SqlDataAdapter(cmdInsertCabecera)
                Dim dpb As New SqlCommandBuilder(dp)
                Dim dt As New DataTable
                dp.Fill(dt)
                dp.InsertCommand = dpb.GetInsertCommand
                dp.UpdateCommand = dpb.GetUpdateCommand
                dp.DeleteCommand = dpb.GetDeleteCommand

                Dim drw1 As DataRow
                ' A new row gets only its key columns here. The shared block below fills the rest
                ' for both new and existing rows, so a re-import overwrites every column it lists.
                If dt.Rows.Count = 0 Then
                    drw1 = dt.NewRow
                    drw1.Item("Empresa") = CodigoEmpresa
                    drw1.Item("Proveedor") = ProvDefec
                    drw1.Item("Serie") = Serie
                    drw1.Item("NumeroFactura") = Numero
                    dt.Rows.Add(drw1)
                End If

                dt.Rows(0).Item("FechaFactura") = FechaDoc
                dt.Rows(0).Item("DesdeFecha") = FechaIni
                dt.Rows(0).Item("HastaFecha") = FechaFin
                dt.Rows(0).Item("FormaPago") = FormaPago
                dt.Rows(0).Item("Domiciliacion") = Domiciliacion
                dt.Rows(0).Item("Vencimiento") = FechaVen
                ' This installment amount is provisional; the second update replaces TotalFactura
                ' with the gross amounts or with the sum of the lines.
                dt.Rows(0).Item("TotalFactura") = TotalFactura
                dt.Rows(0).Item("NumeroRecibo") = 0
                dt.Rows(0).Item("Observaciones") = ""
                dt.Rows(0).Item("TipoFactura") = "O"
                dt.Rows(0).Item("CompraLiquidacion") = "C"
                dt.Rows(0).Item("PeriodoAño") = FechaIni.Year
                dt.Rows(0).Item("PeriodoMes") = FechaIni.Month
                dt.Rows(0).Item("Proceso") = Proceso
                dt.Rows(0).Item("Traspasado") = RecEmi
                dt.Rows(0).Item("Base1") = Base1
                dt.Rows(0).Item("Base2") = Base2
                dt.Rows(0).Item("Base3") = Base3
                dt.Rows(0).Item("PorcentajeIVA1") = PorcentajeIVA1
                dt.Rows(0).Item("PorcentajeIVA2") = PorcentajeIVA2
                dt.Rows(0).Item("PorcentajeIVA3") = PorcentajeIVA3
                dt.Rows(0).Item("ImporteIVA1") = ImporteIVA1
                dt.Rows(0).Item("ImporteIVA2") = ImporteIVA2
                dt.Rows(0).Item("ImporteIVA3") = ImporteIVA3
                dt.Rows(0).Item("Importe1") = Importe1
                dt.Rows(0).Item("Importe2") = Importe2
                dt.Rows(0).Item("Importe3") = Importe3
                dt.Rows(0).Item("TipoEnergia") = "E"
                dt.Rows(0).Item("Liquidador") = Liquidador
                dt.Rows(0).Item("BaseIE") = BaseIE
                dt.Rows(0).Item("CuotaIE") = CuotaIE
                dt.Rows(0).Item("PorcentajeIE") = PorcentajeIE

                ' A flag raised while the header was being prepared leaves the database untouched
                ' for this file, since only a SELECT has run so far, and takes back its count.
                If LineaError Then facturas = facturas - 1 : Continue For
                ' First write, which inserts or updates the header so that it exists before its
                ' lines are inserted. The same dt row is updated again after the lines.
                dp.Update(dt)

                '''''''''''''''''''''''''''''''''
                'insertando lineas
                '''''''''''''''''''''''''''''''
                Dim SumaImportes As Double = 0
                Dim cmdInsertLinea As New SqlCommand("INSERT INTO POOLCOMPRASFACTURASLINEAS (EMPRESA, PROVEEDOR, SERIE, NUMEROFACTURA, LINEA, CONCEPTO, ENERGIAMWH, PRECIO, IMPORTE, CODIGOCONTABLE) " &
                                                      "VALUES (@EMPRESA,@PROVEEDOR,@SERIE,@NUMEROFACTURA,@LINEA,@CONCEPTO,@ENERGIAMWH,@PRECIO,@IMPORTE,@CODIGOCONTABLE)", db)
                cmdInsertLinea.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                cmdInsertLinea.Parameters.Add("@PROVEEDOR", SqlDbType.Int).Value = ProvDefec
                cmdInsertLinea.Parameters.Add("@SERIE", SqlDbType.NVarChar).Value = Serie
                cmdInsertLinea.Parameters.Add("@NUMEROFACTURA", SqlDbType.NVarChar).Value = Numero

                ' All existing lines of this invoice are deleted first, so re-importing a file
                ' replaces its lines instead of adding a second set with the same LINEA numbers.
                Dim cmdDeleteLinea As New SqlCommand("DELETE FROM POOLCOMPRASFACTURASLINEAS WHERE EMPRESA=@EMPRESA AND SERIE=@SERIE AND PROVEEDOR=@PROVEEDOR AND NUMEROFACTURA=@NUMEROFACTURA", db)
                cmdDeleteLinea.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                cmdDeleteLinea.Parameters.Add("@PROVEEDOR", SqlDbType.Int).Value = ProvDefec
                cmdDeleteLinea.Parameters.Add("@SERIE", SqlDbType.NVarChar).Value = Serie
                cmdDeleteLinea.Parameters.Add("@NUMEROFACTURA", SqlDbType.NVarChar).Value = Numero

                If db.State <> ConnectionState.Open Then db.Open()
                cmdDeleteLinea.ExecuteNonQuery()

                ' The four key parameters stay fixed, while these six are set again for each line
                ' before the same command runs.
                cmdInsertLinea.Parameters.Add("@LINEA", SqlDbType.Int)
                cmdInsertLinea.Parameters.Add("@CONCEPTO", SqlDbType.NVarChar)
                cmdInsertLinea.Parameters.Add("@ENERGIAMWH", SqlDbType.Float)
                cmdInsertLinea.Parameters.Add("@PRECIO", SqlDbType.Float)
                cmdInsertLinea.Parameters.Add("@IMPORTE", SqlDbType.Float)
                cmdInsertLinea.Parameters.Add("@CODIGOCONTABLE", SqlDbType.NVarChar)
                ' Multiplicador stays 1 in every path shown, so quantities, amounts and bases are
                ' stored with the sign they have in the XML. OrdenInsercion becomes True at the
                ' first VNAC line and stays True.
                Dim Multiplicador As Integer = 1
                Dim OrdenInsercion As Boolean = False
                'ya comprobado que todas en la pool son de Factura -> Liquidacion es en sentido contrario -> signo negativo


                Dim SumaEnergia As Double = 0
                ' Each item becomes one row, numbered from 1 in document order.
                For f = 0 To Enumerable.Count(f2.Invoices(0).Items) - 1 Step 1
                    Dim LineaFac As Integer = f + 1
                    Dim CodConcepto As String = ""
                    CodConcepto = ds.Tables("InvoiceLine").Rows(f).Item("ArticleCode").ToString
                    ' A missing ArticleCode is sent to the accounting-code lookup as an empty
                    ' string.
                    CodConcepto = f2.Invoices(0).Items(f).ArticleCode

                    Dim codigocontable As String = ""
                    ' The accounting code is looked up per line. TOP 1 without ORDER BY picks one
                    ' row when a concept appears more than once, and an unknown concept stores an
                    ' empty code.
                    Dim cmdCodigoContable As New SqlCommand("SELECT TOP 1 ISNULL(CODIGOCONTABLE,'') AS CODIGOCONTABLE FROM [PoolCompraEnergiaConceptos] WHERE EMPRESA=@EMPRESA AND CONCEPTO=@CONCEPTO", db)
                    cmdCodigoContable.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                    cmdCodigoContable.Parameters.Add("@CONCEPTO", SqlDbType.NVarChar).Value = If(CodConcepto, "")
                    Dim adpCodigoContable As New SqlDataAdapter(cmdCodigoContable)
                    Dim dtCodigoContable As New DataTable
                    adpCodigoContable.Fill(dtCodigoContable)
                    If dtCodigoContable.Rows.Count = 0 Then
                        codigocontable = ""
                    Else
                        codigocontable = dtCodigoContable.Rows(0).Item("CODIGOCONTABLE").ToString
                    End If
                    cmdInsertLinea.Parameters("@CODIGOCONTABLE").Value = codigocontable
                    ' SumaEnergia adds up the quantity of every line whatever its concept; the
                    ' total is stored later as either sold or bought energy as a whole.
                    Dim Cantidad As Double = Double.Parse(f2.Invoices(0).Items(f).Quantity.ToString.Replace(".", ","))
                    SumaEnergia += Cantidad
                    Dim Precio As Double = Double.Parse(ds.Tables("InvoiceLine").Rows(f).Item("UnitPriceWithoutTax").ToString.Replace(".", ","))
                    Precio = Double.Parse(f2.Invoices(0).Items(f).UnitPriceWithoutTax.ToString.Replace(".", ","))
                    Dim Importe11 As Double = Double.Parse(ds.Tables("InvoiceLine").Rows(f).Item("TotalCost").ToString.Replace(".", ","))
                    Importe11 = Double.Parse(f2.Invoices(0).Items(f).TotalCost.ToString.Replace(".", ","))
                    cmdInsertLinea.Parameters("@LINEA").Value = LineaFac
                    cmdInsertLinea.Parameters("@CONCEPTO").Value = CodConcepto

                    ' A single VNAC line anywhere marks the whole invoice: its energy goes to
                    ' EnergiaVendida and CargoAbono becomes V. Example: lines [VNAC 10, other 5]
                    ' give EnergiaVendida = 15 and EnergiaComprada = 0.
                    If CodConcepto = "VNAC" Then
                        OrdenInsercion = True
                    End If

                    cmdInsertLinea.Parameters("@ENERGIAMWH").Value = Cantidad * Multiplicador
                    cmdInsertLinea.Parameters("@PRECIO").Value = Precio

                    cmdInsertLinea.Parameters("@IMPORTE").Value = Importe11 * Multiplicador
                    SumaImportes += Importe11 * Multiplicador

                    ' On a flag the loop stops before this line's insert. Lines inserted earlier
                    ' in the loop remain, and the header keeps the values from its first write.
                    If LineaError Then Exit For
                    If db.State <> ConnectionState.Open Then db.Open()
                    cmdInsertLinea.ExecuteNonQuery()
                Next
                ' Skips the second header update and takes back the count.
                If LineaError Then facturas = facturas - 1 : Continue For

                If OrdenInsercion = True Then
                    dt.Rows(0).Item("EnergiaVendida") = SumaEnergia
                    dt.Rows(0).Item("EnergiaComprada") = 0
                Else
                    dt.Rows(0).Item("EnergiaComprada") = SumaEnergia
                    dt.Rows(0).Item("EnergiaVendida") = 0
                End If

                ' These rewrite the slot values multiplied by Multiplicador, which at 1 equal what
                ' the first update wrote.
                dt.Rows(0).Item("Base1") = Base1 * Multiplicador
                dt.Rows(0).Item("Base2") = Base2 * Multiplicador
                dt.Rows(0).Item("Base3") = Base3 * Multiplicador
                dt.Rows(0).Item("ImporteIVA1") = ImporteIVA1 * Multiplicador
                dt.Rows(0).Item("ImporteIVA2") = ImporteIVA2 * Multiplicador
                dt.Rows(0).Item("ImporteIVA3") = ImporteIVA3 * Multiplicador
                dt.Rows(0).Item("Importe1") = Importe1 * Multiplicador
                dt.Rows(0).Item("Importe2") = Importe2 * Multiplicador
                dt.Rows(0).Item("Importe3") = Importe3 * Multiplicador
                dt.Rows(0).Item("SumaImportes") = SumaImportes

                ' The header total is the sum of the three gross amounts, unless that sum is
                ' exactly 0, in which case it is the sum of the line amounts. Example: Importe1 =
                ' 121 with the others 0 gives TotalFactura = 121; with no tax slots filled and
                ' lines of 40 and 60, it gives 100.
                If Double.Parse(dt.Rows(0).Item("importe1")) + Double.Parse(dt.Rows(0).Item("importe2")) + Double.Parse(dt.Rows(0).Item("importe3")) = 0 Then
                    'en componentes_corrientes seguro que no? asi que total factura = sumaimportes alli tmbn
                    dt.Rows(0).Item("TotalFactura") = SumaImportes
                Else
                    dt.Rows(0).Item("TotalFactura") = Double.Parse(dt.Rows(0).Item("importe1")) + Double.Parse(dt.Rows(0).Item("importe2")) + Double.Parse(dt.Rows(0).Item("importe3"))
                End If

                ' CargoAbono is C unless a VNAC line was seen.
                If OrdenInsercion = False Then 'Componente Corriente; liquidacion
                    dt.Rows(0).Item("CargoAbono") = "C"
                Else
                    dt.Rows(0).Item("CargoAbono") = "V"
                End If
                ' Second write of the same row, carrying the energy figures, SumaImportes, the
                ' recomputed total and CargoAbono. The first write already stored the row, so the
                ' adapter issues an update here.
                dp.Update(dt)
                ' A flag raised by this update removes the file from the count, while the header
                ' and lines written before it stay in the tables.
                If LineaError Then facturas = facturas - 1

            End If

        Next

        ' Reached only after the loop finishes; the number shown is the files counted minus those
        ' flagged.
        MessageBox.Show("Proceso Completado. Se importaron " & facturas & " facturas.", "Welnerio")

        ' The panel is hidden and the bar reset only on this normal end path, not when the folder
        ' had no files.
        PanelImportacion.Visible = False
        pbrImportacion.Value = 0
        Exit Sub
' Because Resume Next returns inside the loop body, a failed step leaves the variable it was
' computing at its earlier or default value, and processing continues until the next LineaError
' check.
Salir:
        MessageBox.Show(Err.Description, "Welnerio")
        LineaError = True
        Resume Next


    End Sub

    Private Sub cmbProveedor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbProveedor.SelectedIndexChanged
        Try
            ' The year combo is shown only when the text equals the fixed supplier name tested
            ' here. Focus then moves to the OK button, and any exception is caught and ignored.
            If cmbProveedor.Text = "OMIE" Then
                cmbAñoOMIE.Visible = True
            Else
                cmbAñoOMIE.Visible = False
            End If

            btnOkImportacion.Focus()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub txtDcIBAN_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDcIBAN.KeyPress
        Try
            ' Enter is detected by comparing the character code with Keys.Enter (13). The next box
            ' gets focus with all its text selected, so typing replaces it, and Handled keeps the
            ' Enter character out of this box.
            If Asc(e.KeyChar) = Keys.Enter Then
                TxtCuenta1.Focus()
                TxtCuenta1.SelectionStart = 0
                TxtCuenta1.SelectionLength = Len(TxtCuenta1.Text)
                e.Handled = True
                Exit Sub
            End If

            If compruebaNumero(Asc(e.KeyChar)) = 0 Then
                'solo permitimos almacenar numeros y retroceso
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    Private Sub txtPaisIBAN_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPaisIBAN.KeyPress
        Try
            ' Enter moves on to txtDcIBAN; every other key reaches this box unfiltered, since no
            ' compruebaNumero check is made here.
            If Asc(e.KeyChar) = Keys.Enter Then
                txtDcIBAN.Focus()
                txtDcIBAN.SelectionStart = 0
                txtDcIBAN.SelectionLength = Len(txtDcIBAN.Text)
                e.Handled = True
                Exit Sub
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Last box of the IE chain: Enter moves on to txtTotalFactura with its text selected.
    ''' </summary>
    Private Sub txtCuotaIE_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCuotaIE.KeyPress
        On Error GoTo salir
        If Asc(e.KeyChar) = Keys.Enter Then
            txtTotalFactura.Focus()
            txtTotalFactura.SelectionStart = 0
            txtTotalFactura.SelectionLength = txtTotalFactura.Text.Length
            e.Handled = True
            Exit Sub
        End If

        ' Assigning KeyChar makes the box receive a comma whichever separator was typed, which
        ' matches the comma the import code parses with.
        If e.KeyChar = "," Or e.KeyChar = "." Then
            e.KeyChar = ","
        Else
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then
                'solo permitimos almacenar numeros y retroceso
                e.Handled = True
            End If

        End If
        Exit Sub
salir:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' The IE boxes form an Enter chain: base, then percentage, then quota, then total invoice.
    ''' Each one turns a typed dot or comma into a comma and passes every other key through
    ''' compruebaNumero. On an error, the handler shows the message and resumes.
    ''' </summary>
    Private Sub txtBaseIE_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtBaseIE.KeyPress
        On Error GoTo salir
        If Asc(e.KeyChar) = Keys.Enter Then
            txtPorcentajeIE.Focus()
            txtPorcentajeIE.SelectionStart = 0
            txtPorcentajeIE.SelectionLength = txtPorcentajeIE.Text.Length
            e.Handled = True
            Exit Sub
        End If

        If e.KeyChar = "," Or e.KeyChar = "." Then
            e.KeyChar = ","
        Else
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then
                'solo permitimos almacenar numeros y retroceso
                e.Handled = True
            End If

        End If
        Exit Sub
salir:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Middle of the IE chain: Enter moves on to txtCuotaIE with its text selected.
    ''' </summary>
    Private Sub txtPorcentajeIE_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPorcentajeIE.KeyPress
        On Error GoTo salir
        If Asc(e.KeyChar) = Keys.Enter Then
            txtCuotaIE.Focus()
            txtCuotaIE.SelectionStart = 0
            txtCuotaIE.SelectionLength = txtCuotaIE.Text.Length
            e.Handled = True
            Exit Sub
        End If

        If e.KeyChar = "," Or e.KeyChar = "." Then
            e.KeyChar = ","
        Else
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then
                'solo permitimos almacenar numeros y retroceso
                e.Handled = True
            End If

        End If
        Exit Sub
salir:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

End Class
