' Imports every XML invoice file found directly in a folder into the pool purchase invoice tables
' of the current company, storing one header row plus its detail lines per file.
' ImportarFacturasXML_OMIE lists the files in lbFicherosLocales and works through them in turn.
' For each file it finds the company's supplier whose name or business name contains OMIE, reads
' the XML into a DataSet and totals its tax bases. It then saves the header through a
' SqlDataAdapter and replaces the detail lines. A second adapter update stores the line total and
' the ISP adjustments, and a final UPDATE sets bought and sold energy and the charge or credit
' flag. All database work uses the shared connection db and CodigoEmpresa, and procesarArchivo,
' which the error handler clears, is checked at several points so that a failing file stops
' midway.
Imports System.Data.SqlClient

Partial Public Class FrmFactuCompraPool
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ruta is searched only at its top level, and with no .xml file the method returns without a
    ''' message; otherwise a message reports how many files were imported. Each invoice is keyed by
    ''' company, OMIE supplier code, series and number padded to four digits. Importing the same
    ''' file again therefore updates its header and replaces its lines rather than duplicating them.
    ''' </summary>
    Public Sub ImportarFacturasXML_OMIE(ByVal ruta As String)

        Dim nombreArchivo As String
        Dim numFacturas As Integer
        Dim procesarArchivo As Boolean
        Dim RegistroN As Integer
        Dim formaPagoAgrupada As Integer
        Dim CodProveedorOMIE As Integer
        ' True unless the file name marks it otherwise. It selects which TIPOFACTURA set of
        ' concepts, C or V, is read for ISP and IE.
        Dim EsFacturaCompra As Boolean

        ' Any runtime error shows its description, and Resume Next continues at the statement
        ' after the one that failed. The handler also clears procesarArchivo, so the current file
        ' stops before its next write and is not counted as imported.
        On Error GoTo Salir

        ' The list box is the work queue: it is refilled with full paths on each call, and the
        ' loop below reads the paths back from it by index.
        lbFicherosLocales.Items.Clear()

        For Each foundDirectory As String In My.Computer.FileSystem.GetFiles(ruta, FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
            lbFicherosLocales.Items.Add(foundDirectory)
        Next

        ' The count rises when a named file is started and falls whenever that file is abandoned,
        ' so it ends as the number of files that got through every check.
        numFacturas = 0

        If lbFicherosLocales.Items.Count = 0 Then
            Exit Sub
        End If

        procesarArchivo = False
        Dim NumFicherosLocales As Integer
        NumFicherosLocales = lbFicherosLocales.Items.Count

        ' Maximum equals the file count, and Value is set to RegistroN + 1, so with 3 files the
        ' bar shows 1, 2 and 3.
        pbrImportacion.Maximum = NumFicherosLocales

        For RegistroN = 0 To lbFicherosLocales.Items.Count - 1
            pbrImportacion.Value = RegistroN + 1
            pbrImportacion.Refresh()
            ' Reset for every file, so an error in an earlier file does not block this one.
            procesarArchivo = True

            Dim CuentaExcepciones As Integer = 0
            Dim ValorCelda As String
            nombreArchivo = ""

            If System.IO.File.Exists(lbFicherosLocales.Items.Item(RegistroN).ToString) = True Then
                nombreArchivo = lbFicherosLocales.Items.Item(RegistroN).ToString

            Else
                ' When the listed path no longer exists, RegistroN moves forward to the next
                ' listed file that does exist, and processing continues with that file.
                Dim CuentaDos As Boolean = False
                Do Until CuentaDos = True Or RegistroN > lbFicherosLocales.Items.Count - 1
                    If System.IO.File.Exists(lbFicherosLocales.Items.Item(RegistroN).ToString) = True Then
                        nombreArchivo = lbFicherosLocales.Items.Item(RegistroN).ToString
                        CuentaDos = True
                        Exit Do
                    End If
                    RegistroN = RegistroN + 1
                Loop
            End If

            Dim cmd As SqlCommand

            ' The supplier is looked up again for every file. ExecuteScalar takes the first column
            ' of the first row, and with no ORDER BY the choice among several matching suppliers
            ' is left to the server.
            cmd = New SqlCommand("SELECT [pro-cod] FROM [TablaProveedores] where ([pro-nom] like '%OMIE%' OR [pro-RAZ] like '%OMIE%') and [pro-emp]=@EMPRESA", db)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            If db.State <> ConnectionState.Open Then db.Open()
            Dim resultadoProveedor As Object = cmd.ExecuteScalar
            ' With no matching supplier the file is skipped silently: nothing is written and
            ' numFacturas is unchanged.
            If resultadoProveedor Is Nothing OrElse resultadoProveedor Is DBNull.Value Then Continue For
            CodProveedorOMIE = Integer.Parse(resultadoProveedor.ToString)
            EsFacturaCompra = True

            ' The second character of the file name without its extension decides the type. For a
            ' name such as XV123 that character is V, and the file is treated as not a purchase.
            If System.IO.Path.GetFileNameWithoutExtension(nombreArchivo).Substring(1, 1) = "V" Then
                EsFacturaCompra = False
            End If

            '***********************************************

            If nombreArchivo <> "" Then

                numFacturas = numFacturas + 1

                Dim factura As New DataSet
                ' XmlReadMode.Auto infers one DataTable per nested or repeated element, named
                ' after that element, with generated _Id columns that link parent and child rows.
                ' The code relies on those tables and on Impuesto_Id, and it reads only row 0 of
                ' the single-occurrence tables.
                factura.ReadXml(nombreArchivo, XmlReadMode.Auto)

                ' Dates are parsed with DateTime.Parse under the current culture. A missing table
                ' or value raises an error, which goes to the handler.
                Dim FechaVto As Date = DateTime.Parse(factura.Tables("Vencimiento").Rows(0).Item("FechaVencimiento").ToString)

                Dim FechaDesdeFacturacion As Date = DateTime.Parse(factura.Tables("PeriodoFacturacion").Rows(0)("FechaInicio").ToString)
                Dim FechaHastaFacturacion As Date = DateTime.Parse(factura.Tables("PeriodoFacturacion").Rows(0)("FechaFin").ToString)

                Dim SerieFactura As String = factura.Tables("CabeceraFactura").Rows(0)("SerieFactura").ToString
                ' NumeroFactura must parse as an integer. It is later stored as text through
                ' Format with 0000, so 7 becomes 0007 and 12345 stays 12345.
                Dim NumeroFactura As Integer = Integer.Parse(factura.Tables("CabeceraFactura").Rows(0)("NumeroFactura").ToString)

                Dim fechaExpedicion As Date
                ValorCelda = factura.Tables("EmisionFactura").Rows(0)("FechaExpedicion").ToString
                fechaExpedicion = DateTime.Parse(ValorCelda)

                Dim ImporteTotal As Double
                ' Swapping the point for a comma lets Double.Parse read the XML decimals under a
                ' culture whose decimal separator is the comma: 1234.56 becomes 1234,56 and parses
                ' as 1234.56.
                ImporteTotal = Double.Parse(factura.Tables("TotalFacturas").Rows(0)("ImporteTotal").ToString.Replace(".", ","))

                Dim Traspasada As String = "NO"
                Dim Proceso As String = ""
                Dim PeriodoAño As Integer = FechaDesdeFacturacion.Year
                Dim PeriodoMes As Integer = FechaDesdeFacturacion.Month
                Dim TipoFactura As String = "O"
                Dim Observaciones As String = ""
                Dim NumeroRecibo As Integer = 0
                Dim Domiciliacion As String = ""

                ' Base1 with its percentage and quota holds IVA, Base2 holds every class that is
                ' neither IVA nor IE, and Base3 with its values stays 0.
                Dim Base1 As Double = 0
                Dim Base2 As Double = 0
                Dim Base3 As Double = 0

                Dim PorcentajeIva1 As Double
                PorcentajeIva1 = 0
                Dim PorcentajeIva2 As Double
                PorcentajeIva2 = 0
                Dim PorcentajeIva3 As Double
                PorcentajeIva3 = 0
                Dim IVA1 As Double = 0
                Dim IVA2 As Double = 0
                Dim IVA3 As Double = 0

                Dim BaseIE As Double = 0
                Dim PorCuotaIE As Double = 0
                Dim CuotaIE As Double = 0

                ' Without a BaseImponible table the file falls to the Else far below, where it is
                ' uncounted and nothing is written for it.
                If Not factura.Tables("BaseImponible") Is Nothing Then
                    For j As Integer = 0 To factura.Tables("BaseImponible").Rows.Count - 1
                        Dim Impuesto_Id As Integer = Integer.Parse(factura.Tables("BaseImponible").Rows(j)("Impuesto_Id").ToString())
                        Dim TipoImpuesto As String = ""

                        Dim dv As DataView
                        dv = New DataView(factura.Tables("Impuesto"))
                        ' Filtering Impuesto on this base's id gives its ClaseImpuesto. The first
                        ' filtered row is used, and when no row matches an error is raised.
                        dv.RowFilter = "Impuesto_ID=" & Impuesto_Id
                        TipoImpuesto = CStr(dv.ToTable.Rows(0).Item("ClaseImpuesto"))

                        If TipoImpuesto = "IVA" Then
                            ' Bases of the same class add up, but each percentage and quota is
                            ' overwritten by the last matching Impuesto or Cuota row. Two IVA
                            ' bases of 100 and 200 therefore give Base1 300, while IVA1 holds only
                            ' the quota of the second base.
                            Base1 = Base1 + Double.Parse(factura.Tables("BaseImponible").Rows(j)("ImporteTotal").ToString.Replace(".", ","))

                            For k = 0 To factura.Tables("Impuesto").Rows.Count - 1
                                If Integer.Parse(factura.Tables("Impuesto").Rows(k)("Impuesto_Id").ToString()) = Impuesto_Id Then
                                    PorcentajeIva1 = Double.Parse(factura.Tables("Impuesto").Rows(k)("PorcentajeImpuesto").ToString.Replace(".", ","))
                                End If
                            Next
                            For k = 0 To factura.Tables("Cuota").Rows.Count - 1
                                If Integer.Parse(factura.Tables("Cuota").Rows(k)("Impuesto_Id").ToString()) = Impuesto_Id Then
                                    IVA1 = Double.Parse(factura.Tables("Cuota").Rows(k)("ImporteTotal").ToString.Replace(".", ","))
                                End If
                            Next

                        ElseIf TipoImpuesto = "IE" Then
                            ' The IE base and quota are replaced, not summed, by each IE entry.
                            BaseIE = Double.Parse(factura.Tables("BaseImponible").Rows(j)("ImporteTotal").ToString.Replace(".", ","))

                            For k = 0 To factura.Tables("Cuota").Rows.Count - 1
                                If Integer.Parse(factura.Tables("Cuota").Rows(k)("Impuesto_Id").ToString()) = Impuesto_Id Then
                                    CuotaIE = Double.Parse(factura.Tables("Cuota").Rows(k)("ImporteTotal").ToString.Replace(".", ","))
                                End If
                            Next
                            ' The IE rate is derived rather than read from the file: a base of
                            ' 1000 with a quota of 51.13 gives 5.113, rounded to six decimals.
                            PorCuotaIE = Math.Round((CuotaIE / BaseIE) * 100, 6)

                        Else
                            ' Every class other than IVA and IE accumulates into Base2, and again
                            ' only the last rate and quota found are kept.
                            Base2 = Base2 + Double.Parse(factura.Tables("BaseImponible").Rows(j)("ImporteTotal").ToString.Replace(".", ","))

                            For k = 0 To factura.Tables("Impuesto").Rows.Count - 1
                                If Integer.Parse(factura.Tables("Impuesto").Rows(k)("Impuesto_Id").ToString()) = Impuesto_Id Then
                                    PorcentajeIva2 = Double.Parse(factura.Tables("Impuesto").Rows(k)("PorcentajeImpuesto").ToString.Replace(".", ","))
                                End If
                            Next

                            For k = 0 To factura.Tables("Cuota").Rows.Count - 1
                                If Integer.Parse(factura.Tables("Cuota").Rows(k)("Impuesto_Id").ToString()) = Impuesto_Id Then
                                    IVA2 = Double.Parse(factura.Tables("Cuota").Rows(k)("ImporteTotal").ToString.Replace(".", ","))
                                End If
                            Next
                        End If
                    Next

                    ' Gross amounts are recomputed from base and rate, not from the quota: a base
                    ' of 1000 at 21 gives 1210 even when the file's quota differs by rounding.
                    Dim Importe1 As Double = Base1 + (Base1 * PorcentajeIva1 / 100)
                    Dim Importe2 As Double = Base2 + (Base2 * PorcentajeIva2 / 100)
                    Dim Importe3 As Double = 0


                    ' Reads the existing header for this key, if there is one, so that the adapter
                    ' inserts a new row or updates the old one.
                    Dim cmdBus As SqlCommand = New SqlCommand("SELECT * FROM POOLCOMPRASFACTURASDATOS WHERE EMPRESA=@EMPRESA AND SERIE=@SERIE AND PROVEEDOR=@PROVEEDOR AND NUMEROFACTURA=@NUMEROFACTURA", db)

                    cmdBus.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                    cmdBus.Parameters.Add("@PROVEEDOR", SqlDbType.Int).Value = CodProveedorOMIE
                    cmdBus.Parameters.Add("@SERIE", SqlDbType.NVarChar).Value = SerieFactura
                    cmdBus.Parameters.Add("@NUMEROFACTURA", SqlDbType.NVarChar).Value = Format(NumeroFactura, "0000")

                    Dim adtBus As New SqlDataAdapter(cmdBus)
                    Dim dtb As New DataTable

                    adtBus.Fill(dtb)
                    ' SqlCommandBuilder derives its commands from the SELECT *, and the update and
                    ' delete commands need the table to have a primary key or a unique column.
                    Dim sqlBdr As New SqlCommandBuilder(adtBus)

                    adtBus.InsertCommand = sqlBdr.GetInsertCommand
                    adtBus.UpdateCommand = sqlBdr.GetUpdateCommand
                    adtBus.DeleteCommand = sqlBdr.GetDeleteCommand

                    ' When no header exists, a row holding only the key columns is added. From
                    ' here on, row 0 is the header in both cases.
                    If dtb.Rows.Count = 0 Then
                        Dim nuevaFila As DataRow = dtb.NewRow

                        nuevaFila("Empresa") = CodigoEmpresa
                        nuevaFila("Proveedor") = CodProveedorOMIE
                        nuevaFila("Serie") = SerieFactura
                        nuevaFila("NumeroFactura") = Format(NumeroFactura, "0000")
                        dtb.Rows.Add(nuevaFila)
                    End If

                    ' Every field is overwritten, so re-importing a file replaces all header
                    ' values.
                    dtb.Rows(0)("FechaFactura") = fechaExpedicion
                    dtb.Rows(0)("DesdeFecha") = FechaDesdeFacturacion
                    dtb.Rows(0)("HastaFecha") = FechaHastaFacturacion
                    dtb.Rows(0)("FormaPago") = formaPagoAgrupada
                    dtb.Rows(0)("Domiciliacion") = Domiciliacion
                    dtb.Rows(0)("Vencimiento") = FechaVto
                    dtb.Rows(0)("TotalFactura") = ImporteTotal
                    dtb.Rows(0)("NumeroRecibo") = 0
                    dtb.Rows(0)("Observaciones") = ""
                    dtb.Rows(0)("TipoFactura") = "O"
                    dtb.Rows(0)("CompraLiquidacion") = "C"
                    dtb.Rows(0)("PeriodoAño") = FechaDesdeFacturacion.Year
                    dtb.Rows(0)("PeriodoMes") = FechaDesdeFacturacion.Month
                    dtb.Rows(0)("Proceso") = ""
                    dtb.Rows(0)("Traspasado") = "NO"

                    dtb.Rows(0)("Base1") = Base1
                    dtb.Rows(0)("Base2") = Base2
                    dtb.Rows(0)("Base3") = Base3

                    dtb.Rows(0)("PorcentajeIVA1") = PorcentajeIva1
                    dtb.Rows(0)("PorcentajeIVA2") = PorcentajeIva2
                    dtb.Rows(0)("PorcentajeIVA3") = PorcentajeIva3

                    dtb.Rows(0)("ImporteIVA1") = IVA1
                    dtb.Rows(0)("ImporteIVA2") = IVA2
                    dtb.Rows(0)("ImporteIVA3") = IVA3

                    dtb.Rows(0)("Importe1") = Importe1
                    dtb.Rows(0)("Importe2") = Importe2
                    dtb.Rows(0)("Importe3") = Importe3
                    '*****
                    dtb.Rows(0)("BaseIE") = BaseIE
                    dtb.Rows(0)("PorcentajeIE") = PorCuotaIE
                    dtb.Rows(0)("CuotaIE") = CuotaIE
                    dtb.Rows(0)("TipoEnergia") = "E"
                    dtb.Rows(0)("CargoAbono") = "C"
                    ' An earlier error in this file has cleared procesarArchivo, so the file is
                    ' uncounted and skipped before its header is saved.
                    If Not procesarArchivo Then numFacturas = numFacturas - 1 : Continue For
                    ' Inserts or updates the header before its lines are written; the same row is
                    ' saved again after the detail loop.
                    adtBus.Update(dtb)

                    Dim SumaImportes As Double = 0

                    '***************** Insertar las lineas de detalle

                    Dim CmdInsertaLinea As SqlCommand
                    Dim ISP As Boolean
                    Dim IE As Double

                    ' One command is reused for every line. The key parameters are set once here,
                    ' and the per-line parameters are added further down without values and filled
                    ' inside the detail loop.
                    CmdInsertaLinea = New SqlCommand("INSERT INTO POOLCOMPRASFACTURASLINEAS (EMPRESA, PROVEEDOR, SERIE, NUMEROFACTURA, LINEA, CONCEPTO, ENERGIAMWH, PRECIO, IMPORTE, CODIGOCONTABLE) VALUES (@EMPRESA,@PROVEEDOR,@SERIE,@NUMEROFACTURA,@LINEA,@CONCEPTO,@ENERGIAMWH,@PRECIO,@IMPORTE,@CODIGOCONTABLE)", db)

                    CmdInsertaLinea.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                    CmdInsertaLinea.Parameters.Add("@PROVEEDOR", SqlDbType.Int).Value = CodProveedorOMIE
                    CmdInsertaLinea.Parameters.Add("@SERIE", SqlDbType.NVarChar).Value = SerieFactura
                    CmdInsertaLinea.Parameters.Add("@NUMEROFACTURA", SqlDbType.NVarChar).Value = Format(NumeroFactura, "0000")

                    ' Deleting all existing lines of this invoice lets the lines numbered from 1
                    ' below replace them instead of clashing with them or adding to them.
                    Dim cmdBOR As SqlCommand = New SqlCommand("DELETE FROM POOLCOMPRASFACTURASLINEAS WHERE EMPRESA=@EMPRESA AND SERIE=@SERIE AND PROVEEDOR=@PROVEEDOR AND NUMEROFACTURA=@NUMEROFACTURA", db)
                    cmdBOR.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                    cmdBOR.Parameters.Add("@PROVEEDOR", SqlDbType.Int).Value = CodProveedorOMIE
                    cmdBOR.Parameters.Add("@SERIE", SqlDbType.NVarChar).Value = SerieFactura
                    cmdBOR.Parameters.Add("@NUMEROFACTURA", SqlDbType.NVarChar).Value = Format(NumeroFactura, "0000")
                    If db.State <> ConnectionState.Open Then db.Open()
                    cmdBOR.ExecuteNonQuery()

                    CmdInsertaLinea.Parameters.Add("@LINEA", SqlDbType.Int)
                    CmdInsertaLinea.Parameters.Add("@CONCEPTO", SqlDbType.NVarChar)
                    CmdInsertaLinea.Parameters.Add("@ENERGIAMWH", SqlDbType.Float)
                    CmdInsertaLinea.Parameters.Add("@PRECIO", SqlDbType.Float)
                    CmdInsertaLinea.Parameters.Add("@IMPORTE", SqlDbType.Float)
                    CmdInsertaLinea.Parameters.Add("@CODIGOCONTABLE", SqlDbType.NVarChar)

                    '************** Recuperamos los conceptos de compra que consideramos ISP

                    Dim CmdConceptosISP As New SqlCommand("SELECT ISNULL(CONCEPTO,'') AS CONCEPTO FROM [PoolCompraEnergiaConceptos] WHERE EMPRESA=@EMPRESA AND ISP=1 AND TIPOFACTURA='" & IIf(EsFacturaCompra = True, "C", "V") & "'", db)
                    CmdConceptosISP.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa

                    Dim adtParametros As New SqlDataAdapter(CmdConceptosISP)
                    Dim dtParametros As New DataTable
                    Dim i As Integer

                    adtParametros.Fill(dtParametros)
                    i = dtParametros.Rows.Count - 1
                    ' An empty result would give a bound of -1, so the bound is raised to 0 and
                    ' the array always has one element. The match loop runs to Rows.Count - 1, so
                    ' that padding element is never compared.
                    If i = -1 Then i = 0

                    Dim ConceptosCompraISP(i) As String
                    If dtParametros.Rows.Count = 0 Then
                        ConceptosCompraISP(0) = ""
                    Else
                        For i = 0 To dtParametros.Rows.Count - 1
                            ConceptosCompraISP(i) = dtParametros.Rows(i)("CONCEPTO").ToString
                        Next
                    End If

                    '************** Recuperamos los conceptos de compra que llevan IE

                    Dim CmdConceptosIE As New SqlCommand("SELECT ISNULL(CONCEPTO,'') AS CONCEPTO FROM [PoolCompraEnergiaConceptos] WHERE EMPRESA=@EMPRESA AND IE=1 AND TIPOFACTURA='" & IIf(EsFacturaCompra = True, "C", "V") & "'", db)
                    CmdConceptosIE.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa

                    Dim adtParametrosIE As New SqlDataAdapter(CmdConceptosIE)
                    Dim dtParametrosIE As New DataTable

                    adtParametrosIE.Fill(dtParametrosIE)
                    ' Same sizing rule as the ISP array, here for the IE concepts.
                    i = dtParametrosIE.Rows.Count - 1
                    If i = -1 Then i = 0

                    Dim ConceptosCompraIE(i) As String
                    If dtParametrosIE.Rows.Count = 0 Then
                        ConceptosCompraIE(0) = ""
                    Else
                        For i = 0 To dtParametrosIE.Rows.Count - 1
                            ConceptosCompraIE(i) = dtParametrosIE.Rows(i)("CONCEPTO").ToString
                        Next
                    End If

                    '******************

                    Dim RegistroLinea As Integer = 0

                    For I = 0 To factura.Tables("Detalle").Rows.Count - 1

                        RegistroLinea = I + 1
                        Dim Concepto As String = ""
                        Dim EnergiaMWH As Double
                        Dim PrecioMWH As Double
                        Dim ImporteLinea As Double

                        ' The concept comes from the issuer reference column when the table has
                        ' one, otherwise from the receiver reference, and otherwise stays empty.
                        If factura.Tables("Detalle").Columns.IndexOf("ReferenciaOperacionEmisor") <> -1 Then
                            Concepto = factura.Tables("Detalle").Rows(I)("ReferenciaOperacionEmisor").ToString
                        Else
                            If factura.Tables("Detalle").Columns.IndexOf("ReferenciaOperacionReceptor") <> -1 Then
                                Concepto = factura.Tables("Detalle").Rows(I)("ReferenciaOperacionReceptor").ToString
                            End If
                        End If

                        ' Cantidad, PrecioUnitarioSinImpuestos and ImporteBruto are stored as the
                        ' line's energy, price and amount.
                        EnergiaMWH = Double.Parse(factura.Tables("Detalle").Rows(I)("Cantidad").ToString.Replace(".", ","))
                        PrecioMWH = Double.Parse(factura.Tables("Detalle").Rows(I)("PrecioUnitarioSinImpuestos").ToString.Replace(".", ","))
                        ImporteLinea = Double.Parse(factura.Tables("Detalle").Rows(I)("ImporteBruto").ToString.Replace(".", ","))

                        '****** Comprobamos si es un concepto con ISP

                        For ISPK = 0 To dtParametros.Rows.Count - 1
                            ' For each ISP concept that matches, the line amount is added in
                            ' memory to the header's Base2 and Importe2, and ISP2 is set to S. A
                            ' concept listed twice adds the amount twice, and these changes reach
                            ' the database only with the second Update.
                            If Concepto = ConceptosCompraISP(ISPK) Then
                                ISP = False
                                ISP = True
                                dtb.Rows(0)("Base2") += ImporteLinea
                                dtb.Rows(0)("Importe2") += ImporteLinea
                                dtb.Rows(0)("ISP2") = "S"
                            End If
                        Next

                        '****** Comprobamos si lleva IE
                        For IEK = 0 To dtParametrosIE.Rows.Count - 1
                            If Concepto = ConceptosCompraIE(IEK) Then
                                ' A concept in the IE list sets the header's IE3 to 0.
                                dtb.Rows(0)("IE3") = 0
                            End If
                        Next

                        IE = 0

                        '********* Recuperamos el código contable del concepto

                        Dim CodigoContable As String = ""
                        ' The accounting code is looked up by company and concept only, with no C
                        ' or V filter. A missing row or a null code gives an empty code.
                        Dim CmdCodContable As New SqlCommand("SELECT TOP 1 ISNULL(CODIGOCONTABLE,'') AS CODIGOCONTABLE FROM [PoolCompraEnergiaConceptos] WHERE EMPRESA=@EMPRESA AND CONCEPTO=@CONCEPTO", db)
                        CmdCodContable.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                        CmdCodContable.Parameters.Add("@CONCEPTO", SqlDbType.NVarChar).Value = Concepto

                        Dim adtCodigoContable As New SqlDataAdapter(CmdCodContable)
                        Dim dtCodigoContable As New DataTable

                        adtCodigoContable.Fill(dtCodigoContable)

                        If dtCodigoContable.Rows.Count = 0 Then
                            CodigoContable = ""
                        Else
                            CodigoContable = dtCodigoContable.Rows(0)("CODIGOCONTABLE").ToString
                        End If

                        '***********************************************************************

                        CmdInsertaLinea.Parameters("@LINEA").Value = RegistroLinea
                        CmdInsertaLinea.Parameters("@CONCEPTO").Value = Concepto
                        CmdInsertaLinea.Parameters("@ENERGIAMWH").Value = EnergiaMWH
                        CmdInsertaLinea.Parameters("@PRECIO").Value = PrecioMWH
                        CmdInsertaLinea.Parameters("@IMPORTE").Value = ImporteLinea
                        CmdInsertaLinea.Parameters("@CODIGOCONTABLE").Value = CodigoContable

                        ' SumaImportes totals ImporteBruto over all lines, whether or not they are
                        ' ISP.
                        SumaImportes = SumaImportes + ImporteLinea

                        ' Stops inserting after an error in this file. Lines already inserted and
                        ' the header already saved stay in the database.
                        If Not procesarArchivo Then Exit For
                        If db.State <> ConnectionState.Open Then db.Open()
                        CmdInsertaLinea.ExecuteNonQuery()

                    Next
                    ' The file is abandoned and uncounted before its header totals and energy are
                    ' updated.
                    If Not procesarArchivo Then numFacturas = numFacturas - 1 : Continue For

                    If IE <> 0 Then
                        '*********
                        Dim CodigoContableIIE As String = ""
                        Dim CmdCodContableIIE As New SqlCommand("SELECT TOP 1 ISNULL(CODIGOCONTABLE,'') AS CODIGOCONTABLE FROM [PoolCompraEnergiaConceptos] WHERE EMPRESA=@EMPRESA AND CONCEPTO='IIE'", db)
                        CmdCodContableIIE.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa

                        Dim adtCodigoContableIIE As New SqlDataAdapter(CmdCodContableIIE)
                        Dim dtCodigoContableIIE As New DataTable

                        adtCodigoContableIIE.Fill(dtCodigoContableIIE)

                        If dtCodigoContableIIE.Rows.Count = 0 Then
                            CodigoContableIIE = ""
                        Else
                            CodigoContableIIE = dtCodigoContableIIE.Rows(0)("CODIGOCONTABLE").ToString
                        End If

                        CmdInsertaLinea.Parameters("@LINEA").Value = RegistroLinea + 1
                        CmdInsertaLinea.Parameters("@CONCEPTO").Value = "IIE"
                        CmdInsertaLinea.Parameters("@ENERGIAMWH").Value = 0
                        CmdInsertaLinea.Parameters("@PRECIO").Value = 0
                        CmdInsertaLinea.Parameters("@IMPORTE").Value = IE
                        CmdInsertaLinea.Parameters("@CODIGOCONTABLE").Value = CodigoContableIIE

                        If db.State <> ConnectionState.Open Then db.Open()
                        CmdInsertaLinea.ExecuteNonQuery()

                    End If

                    ' Second save of the header row, carrying SumaImportes and the ISP changes
                    ' made in the detail loop.
                    dtb.Rows(0)("SumaImportes") = SumaImportes
                    adtBus.Update(dtb)

                    ' Reads back the lines just stored, so the energy totals come from the
                    ' database rather than from the XML.
                    Dim cmdEnergiaCompVend As SqlCommand = New SqlCommand("SELECT CONCEPTO, ENERGIAMWH FROM POOLCOMPRASFACTURASLINEAS WHERE EMPRESA=@EMPRESA AND PROVEEDOR=@PROVEEDOR AND SERIE=@SERIE AND NUMEROFACTURA=@NUMEROFACTURA ORDER BY CONCEPTO", db)

                    cmdEnergiaCompVend.Parameters.Add("@EMPRESA", SqlDbType.Int)
                    cmdEnergiaCompVend.Parameters.Add("@PROVEEDOR", SqlDbType.Int)
                    cmdEnergiaCompVend.Parameters.Add("@SERIE", SqlDbType.NVarChar)
                    cmdEnergiaCompVend.Parameters.Add("@NUMEROFACTURA", SqlDbType.NVarChar)

                    cmdEnergiaCompVend.Parameters("@EMPRESA").Value = CodigoEmpresa
                    cmdEnergiaCompVend.Parameters("@PROVEEDOR").Value = CodProveedorOMIE
                    cmdEnergiaCompVend.Parameters("@SERIE").Value = SerieFactura
                    cmdEnergiaCompVend.Parameters("@NUMEROFACTURA").Value = Format(NumeroFactura, "0000")

                    Dim adtEnergiaCompVend As New SqlDataAdapter(cmdEnergiaCompVend)
                    Dim dtEnergiaCompVend As New DataTable

                    adtEnergiaCompVend.Fill(dtEnergiaCompVend)

                    Dim EnergiaComprada As Double = 0
                    Dim EnergiaVendida As Double = 0

                    ' The exact codes EC and EV are checked first, and then the first letter V or
                    ' C. Math.Abs ignores the sign, so EC -10 plus VX 4 gives 10 bought and 4
                    ' sold. An empty concept matches neither letter.
                    For a = 0 To dtEnergiaCompVend.Rows.Count - 1
                        If dtEnergiaCompVend.Rows(a)("Concepto").ToString.ToUpper = "EC" Then
                            If Not dtEnergiaCompVend.Rows(a)("EnergiaMWH") Is DBNull.Value Then
                                EnergiaComprada = EnergiaComprada + Math.Abs(dtEnergiaCompVend.Rows(a)("EnergiaMWH"))
                            End If

                        ElseIf dtEnergiaCompVend.Rows(a)("Concepto").ToString.ToUpper = "EV" Then
                            If Not dtEnergiaCompVend.Rows(a)("EnergiaMWH") Is DBNull.Value Then
                                EnergiaVendida = EnergiaVendida + Math.Abs(dtEnergiaCompVend.Rows(a)("EnergiaMWH"))
                            End If
                        ElseIf dtEnergiaCompVend.Rows(a)("Concepto").ToString.ToUpper.StartsWith("V") Then
                            If Not dtEnergiaCompVend.Rows(a)("EnergiaMWH") Is DBNull.Value Then
                                EnergiaVendida = EnergiaVendida + Math.Abs(dtEnergiaCompVend.Rows(a)("EnergiaMWH"))
                            End If
                        ElseIf dtEnergiaCompVend.Rows(a)("Concepto").ToString.ToUpper.StartsWith("C") Then
                            If Not dtEnergiaCompVend.Rows(a)("EnergiaMWH") Is DBNull.Value Then
                                EnergiaComprada = EnergiaComprada + Math.Abs(dtEnergiaCompVend.Rows(a)("EnergiaMWH"))
                            End If
                        End If
                    Next

                    Dim cmdUpDate As String = "UPDATE POOLCOMPRASFACTURASDATOS SET CARGOABONO=@CA, ENERGIACOMPRADA=@COMPRADA, ENERGIAVENDIDA=@VENDIDA, BASEIE=@BASEIE, CUOTAIE=@CUOTAIE, PORCENTAJEIE=@PORCENTAJEIE WHERE EMPRESA=@EMPRESA AND PROVEEDOR=@PROVEEDOR AND SERIE=@SERIE AND NUMEROFACTURA=@NUMEROFACTURA"
                    Dim cmdActualizar As New SqlCommand(cmdUpDate, db)

                    ' CARGOABONO is C when any energy is bought, V when energy is only sold, and C
                    ' when both totals are 0. For example, 10 bought and 4 sold gives C, while 0
                    ' bought and 4 sold gives V.
                    If EnergiaComprada > 0 Then
                        cmdActualizar.Parameters.Add("@CA", SqlDbType.NVarChar).Value = "C"
                    Else
                        If EnergiaVendida > 0 Then
                            cmdActualizar.Parameters.Add("@CA", SqlDbType.NVarChar).Value = "V"
                        Else
                            cmdActualizar.Parameters.Add("@CA", SqlDbType.NVarChar).Value = "C"
                        End If
                    End If

                    cmdActualizar.Parameters.Add("@COMPRADA", SqlDbType.Float).Value = EnergiaComprada
                    cmdActualizar.Parameters.Add("@VENDIDA", SqlDbType.Float).Value = EnergiaVendida

                    ' These IE values repeat the ones already written through the adapter.
                    cmdActualizar.Parameters.Add("@BASEIE", SqlDbType.Float).Value = BaseIE
                    cmdActualizar.Parameters.Add("@PORCENTAJEIE", SqlDbType.Float).Value = PorCuotaIE
                    cmdActualizar.Parameters.Add("@CUOTAIE", SqlDbType.Float).Value = CuotaIE

                    cmdActualizar.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                    cmdActualizar.Parameters.Add("@PROVEEDOR", SqlDbType.Int).Value = CodProveedorOMIE
                    cmdActualizar.Parameters.Add("@SERIE", SqlDbType.NVarChar).Value = SerieFactura
                    cmdActualizar.Parameters.Add("@NUMEROFACTURA", SqlDbType.NVarChar).Value = Format(NumeroFactura, "0000")

                    ' Skips the final update when an earlier step of this file has failed.
                    If Not procesarArchivo Then numFacturas = numFacturas - 1 : Continue For
                    If db.State <> ConnectionState.Open Then db.Open()
                    cmdActualizar.ExecuteNonQuery()
                    ' An error in the UPDATE jumps to the handler, which clears procesarArchivo,
                    ' and Resume Next continues here, so the file is uncounted.
                    If Not procesarArchivo Then numFacturas = numFacturas - 1

                Else
                    ' No BaseImponible table: this undoes the count taken when the file was
                    ' opened.
                    numFacturas = numFacturas - 1
                End If

            End If
        Next

        ' The count excludes files without tax bases and files that hit errors.
        MessageBox.Show("Proceso Completado. Se importaron " & numFacturas & " facturas.", "Welnerio")
        ' Hides the import panel and resets the bar for the next run.
        PanelImportacion.Visible = False : pbrImportacion.Value = 0
        ' Keeps normal completion from falling into the handler below.
        Exit Sub

Salir:
        ' The handler stays in force for the whole method, so every failing statement in any file
        ' shows its own message box and processing carries on.
        MessageBox.Show(Err.Description, "Welnerio")
        procesarArchivo = False
        Resume Next

    End Sub

End Class
