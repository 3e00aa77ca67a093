' Gives the invoice form its date-range field handling, an Excel export of the grid, a dialog
' launcher, a batch that rewrites territorial-supplement texts on purchase receipts, and company
' and tariff flag lookups. Each pair of text box and date picker is kept in step: picker CloseUp
' handlers write formatted text, and text LostFocus handlers validate the text and push it back
' into the picker. The supplement batch takes each grid row's invoice XML and finds the matching
' ReciboGraficoCompras row through the distributor's supplier. It then overwrites that row's
' BOE2013 columns. Every query uses the class-level db connection and CodigoEmpresa, so both must
' be set before any of these handlers or functions run.
Imports Ionic
Imports system
Imports System.Runtime.InteropServices
Imports ClosedXML.Excel
Imports System.Data.OleDb
Imports Newtonsoft.Json
Imports IxveVex.FacturacionV3
Imports System.Xml.Serialization
Imports ICSharpCode
Imports Ionic.Zip
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports APIVerifactu
Imports System.Data.SqlClient

Partial Public Class FacturasXmlV3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies the picked start date into txtFechaDesde as dd/MM/yyyy, then moves focus to the
    ''' end-date box so the user can go on to it.
    ''' </summary>
    Private Sub dtpFechaDesde_CloseUp(sender As Object, e As EventArgs) Handles dtDesde.CloseUp
        Try
            txtFechaDesde.Text = Format(DateTime.Parse(dtDesde.Value), "dd/MM/yyyy")
            txtFechaHasta.Focus()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtFechaHasta_LostFocus(sender As Object, e As EventArgs) Handles txtFechaHasta.LostFocus
        Try
            ' The expression is evaluated as (Text = "") = False, so this branch runs only when
            ' the box holds some text.
            If txtFechaHasta.Text = "" = False Then
                ' Valid text is rewritten in dd/MM/yyyy form and mirrored into dtHasta. Invalid
                ' text brings a message, gives focus back and selects all the text so the next
                ' keystroke replaces it.
                If IsDate(txtFechaHasta.Text) Then
                    Dim fecha As Date = DateTime.Parse(txtFechaHasta.Text)
                    txtFechaHasta.Text = Format(fecha, "dd/MM/yyyy")
                    dtHasta.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    txtFechaHasta.Focus()
                    txtFechaHasta.SelectionStart = 0
                    txtFechaHasta.SelectionLength = txtFechaHasta.Text.Length
                End If
            Else
                ' An empty end box resets the picker to the current moment.
                dtHasta.Value = DateTime.Now
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of the text box handler above: a date picked in dtHasta is written back into
    ''' txtFechaHasta as dd/MM/yyyy.
    ''' </summary>
    Private Sub dtHasta_CloseUp(sender As Object, e As EventArgs) Handles dtHasta.CloseUp
        Try
            txtFechaHasta.Text = Format(DateTime.Parse(dtHasta.Value), "dd/MM/yyyy")
            txtFechaHasta.Focus()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same validate-and-sync rule as txtFechaHasta_LostFocus, applied to the second pair of
    ''' end-date controls (tbHasta and tpHasta).
    ''' </summary>
    Private Sub tbHasta_LostFocus(sender As Object, e As EventArgs) Handles tbHasta.LostFocus
        Try
            If tbHasta.Text = "" = False Then
                If IsDate(tbHasta.Text) Then
                    Dim fecha As Date = DateTime.Parse(tbHasta.Text)
                    tbHasta.Text = Format(fecha, "dd/MM/yyyy")
                    tpHasta.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    tbHasta.Focus()
                    tbHasta.SelectionStart = 0
                    tbHasta.SelectionLength = tbHasta.Text.Length
                End If
            Else
                tpHasta.Value = DateTime.Now
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Taking .Date first drops the time part, so the text box gets only the calendar day.
    ''' </summary>
    Private Sub tpHasta_CloseUp(sender As Object, e As EventArgs) Handles tpHasta.CloseUp
        Try
            tbHasta.Text = Format(DateTime.Parse(tpHasta.Value.Date), "dd/MM/yyyy")
            tbHasta.Focus()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    ''' <summary>
    ''' Start-date counterpart of tbHasta_LostFocus; only the empty case behaves differently.
    ''' </summary>
    Private Sub tbDesde_LostFocus(sender As Object, e As EventArgs) Handles tbDesde.LostFocus
        Try
            If tbDesde.Text = "" = False Then
                If IsDate(tbDesde.Text) Then
                    Dim fecha As Date = DateTime.Parse(tbDesde.Text)
                    tbDesde.Text = Format(fecha, "dd/MM/yyyy")
                    tpDesde.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    tbDesde.Focus()
                    tbDesde.SelectionStart = 0
                    tbDesde.SelectionLength = tbDesde.Text.Length
                End If
            Else
                ' An empty start box sets the picker to the fixed early date in this literal, not
                ' to now as the end fields do. The string is converted to a Date under the current
                ' culture's rules.
                tpDesde.Value = "01/01/1753"
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the picked start day, without time, into tbDesde and keeps focus on that box.
    ''' </summary>
    Private Sub tpDesde_CloseUp(sender As Object, e As EventArgs) Handles tpDesde.CloseUp
        Try
            tbDesde.Text = Format(DateTime.Parse(tpDesde.Value.Date), "dd/MM/yyyy")
            tbDesde.Focus()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    ''' <summary>
    ''' Returns True when numero cannot be parsed as a Double under the current culture, for example
    ''' "12,5x". On an exception the message is either logged with the file name and CUPS or shown
    ''' on screen, as OcultarMensajesF1 decides. The function then ends without a Return, so it
    ''' yields False.
    ''' </summary>
    Private Function demasiadoLargo(numero As String, NombreFichero As String, CUPS As String) As Boolean
        Try
            Dim z As Double
            Return Double.TryParse(numero, z) = False
        Catch ex As Exception
            If OcultarMensajesF1 Then
                GrabarTablaMensajes(ex.Message, NombreFichero, CUPS.ToString, "CE")
            Else
                MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End If
        End Try
    End Function


    Private Sub ExcelExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExcelExport.Click
        Try

            ' Writes the grid's current data source to a workbook named with a yyyyMMddHHmmss
            ' timestamp. Repeated exports in different seconds therefore never reuse a file name.
            ExcelDataTable(gridDatos.DataSource, AppPath(True) & "ExportacionExcelFacturas_" & Format(DateTime.Parse(Now), "yyyyMMddHHmmss") & ".xlsx", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    Private Sub ImportarInventarioManual_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ImportarInventarioManual.Click
        Try
            ' Opens the import form modally; this handler blocks until that form closes.
            frmImportarInventarioManual.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    ''' <summary>
    ''' The user must confirm first; any answer except Yes leaves without touching a row.
    ''' </summary>
    Private Sub btnRecargarSuplementosTerritoriales_Click(sender As Object, e As EventArgs) Handles btnRecargarSuplementosTerritoriales.Click
        Try
            If MessageBox.Show("¿Desea traspasar toda la información de los Suplementos Territoriales de los ficheros seleccionados a las facturas de peaje correspondientes?", "Welnerio",
            MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation,
            MessageBoxDefaultButton.Button1) <> Windows.Forms.DialogResult.Yes Then
                Exit Sub
            End If
            ' Each grid row is handled inside its own Try whose Catch is empty. A row that fails
            ' anywhere outside the inner handlers is skipped without notice, and the loop moves on
            ' to the next row.
            For Each row As DataRow In gridDatos.DataSource.Rows
                Try
                    ' These go into class-level fields, not locals, so their value after the loop
                    ' is whatever the last row that reached this point set.
                    cliente = row("Codigo Cliente")
                    textoIncidencias = IIf(IsDBNull(row("TextoIncidencia")) = False, row("TextoIncidencia"), "")
                    Dim xmlhelper As New XmlHelper
                    Dim Mensaje As New IxveVex.FacturacionV3.MensajeFacturacion
                    ' Rebuilds the invoice message from the XML text in the row's Fichero column.
                    ' Only the first FacturaATR of the message is read below.
                    Mensaje = xmlhelper.Deserialize(New XmlSerializer(New IxveVex.FacturacionV3.MensajeFacturacion().GetType), row("Fichero"))
                    Dim Factura As String
                    Dim CodigoFiscalFactura As String
                    If Not Mensaje.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.CodigoFiscalFactura Is Nothing Then
                        CodigoFiscalFactura = Mensaje.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.CodigoFiscalFactura
                        Factura = CodigoFiscalFactura
                        ' The fiscal code is split with the last 20 characters as the receipt
                        ' number and anything before them as the series. For example, a
                        ' 23-character code gives a 3-character series plus the final 20.
                        If CodigoFiscalFactura.Length > 20 Then
                            CodigoFiscalFactura = CodigoFiscalFactura.Substring(CodigoFiscalFactura.Length - 20, 20)
                        End If
                    Else
                        CodigoFiscalFactura = Mensaje.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.CodigoFiscalFactura
                        Factura = CodigoFiscalFactura
                        If CodigoFiscalFactura.Length > 20 Then
                            CodigoFiscalFactura = CodigoFiscalFactura.Substring(CodigoFiscalFactura.Length - 20, 20)
                        End If
                    End If
                    ' When the code is 20 characters or shorter there is no leading part, so the
                    ' series becomes "E" and the whole code is the number. If the code is absent,
                    ' Length raises an error here and the row-level catch skips the row.
                    If Factura.Length > 20 Then
                        Factura = Factura.Substring(0, Factura.Length - 20)
                    Else
                        Factura = ""
                    End If
                    If Factura = "" Then
                        Factura = "E"
                    End If
                    Dim CodigoDistribuidora As String = Mensaje.Cabecera.CodigoREEEmpresaEmisora.ToString
                    Dim CUPS As String = Mensaje.Cabecera.CUPS.ToString
                    Dim dt As DataTable
                    ' Looks up the distributor by its emitting-company code. If no row comes back,
                    ' reading Rows(0) throws and the row is skipped silently.
                    Dim cm As New SqlCommand("SELECT proveedor,MantenerFechasF1 FROM EmpresasDistribuidoras where empresa=@empresa and codigo=@codigo", db)
                    cm.Parameters.Add("@codigo", SqlDbType.NVarChar).Value = CodigoDistribuidora
                    cm.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                    Dim da As New SqlDataAdapter(cm)
                    Dim cb As New SqlCommandBuilder(da)
                    dt = New DataTable
                    da.Fill(dt)
                    Dim MantenerFechasF1 As Boolean = dt.Rows(0)("MantenerFechasF1")
                    Dim idProveedor As Integer
                    ' A null Proveedor makes the Integer assignment fail. That case gets its own
                    ' message and moves on to the next grid row.
                    Try
                        idProveedor = dt.Rows(0)("Proveedor")
                    Catch ex As Exception
                        MessageBox.Show("La distribuidora con código " & CodigoDistribuidora & " no tiene un proveedor asociado", "Welnerio")
                        Continue For
                    End Try
                    ' Finds the purchase receipt that matches company, supplier, series and
                    ' number. The command builder lets da1.Update write edits to this row back to
                    ' the table.
                    Dim cmd As New SqlCommand("Select * from ReciboGraficoCompras where empresa=@empresa and Proveedor=@proveedor and Serie=@serie and Numero=@numero", db)
                    cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                    cmd.Parameters.Add("@proveedor", SqlDbType.Int).Value = idProveedor
                    cmd.Parameters.Add("@serie", SqlDbType.NVarChar).Value = Trim(Factura)
                    cmd.Parameters.Add("@numero", SqlDbType.NVarChar).Value = CodigoFiscalFactura
                    Dim da1 As New SqlDataAdapter(cmd)
                    Dim cb1 As New SqlCommandBuilder(da1)
                    Dim dt1 As DataTable = New DataTable
                    da1.Fill(dt1)
                    ' Invoices with no matching receipt are left alone.
                    If dt1.Rows.Count = 0 Then Continue For
                    Try
                        If Not Mensaje.Facturas.FacturaATR(0).ConceptoRepercutible Is Nothing Then
                            For Each ConceptoRepercutible As IxveVex.FacturacionV3.ConceptoRepercutibleFact In Mensaje.Facturas.FacturaATR(0).ConceptoRepercutible
                                Dim ConceptoRepercutibleT As String = ""
                                Dim ImporteConceptoRepercutible As Double = 0
                                Try
                                    ' Enum member names for numeric codes carry an "Item" prefix,
                                    ' such as Item48. Removing it leaves the bare code compared
                                    ' below.
                                    ConceptoRepercutibleT = ConceptoRepercutible.ConceptoRepercutible.ToString
                                    ConceptoRepercutibleT = Replace(ConceptoRepercutibleT, "Item", "")
                                Catch ex As Exception

                                End Try
                                Try
                                    ' An import that cannot be parsed stays at 0 instead of
                                    ' stopping the concept.
                                    ImporteConceptoRepercutible = Double.Parse(ConceptoRepercutible.ImporteTotalConceptoRepercutible)
                                Catch ex As Exception
                                End Try
                                ' Only concepts 48 and 49 are processed. If several appear in one
                                ' invoice, each one overwrites the same receipt columns, so the
                                ' last one wins.
                                If ConceptoRepercutibleT = "48" Or ConceptoRepercutibleT = "49" Then
                                    ' Gets the supply province name of the row's customer to build
                                    ' the supplement description. A missing customer or a null
                                    ' name falls back to the text without a province.
                                    Dim cms As New SqlCommand("Select [prov-nom] from Abonados left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.provinciasum=Tablaprovincias.[prov-cod] where Abonados.empresa=@empresa and Abonados.CodAbonado=@cliente", db)
                                    cms.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                    cms.Parameters.Add("@cliente", SqlDbType.NVarChar).Value = cliente
                                    Dim das As New SqlDataAdapter(cms)
                                    Dim cbs As New SqlCommandBuilder(das)
                                    Dim dts As New DataTable
                                    das.Fill(dts)
                                    If dts.Rows.Count <> 0 Then
                                        If dts.Rows(0)("prov-nom") Is DBNull.Value = False Then dt1.Rows(0)("BOE2013TextoSuplemento") = "Suplemento territorial por tributos autonómicos de la Provincia de " & dts.Rows(0)("prov-nom") & " del año 2013" Else dt1.Rows(0)("BOE2013TextoSuplemento") = "Suplemento territorial por tributos autonómicos del año 2013"
                                    Else
                                        dt1.Rows(0)("BOE2013TextoSuplemento") = "Suplemento territorial por tributos autonómicos del año 2013"
                                    End If
                                    Dim Fraccion As String = "0"
                                    Dim Comentarios As String
                                    Dim ImportePotencia As Double
                                    Dim ImporteConsumo As Double
                                    Dim FechaDesde As String
                                    Dim FechaHasta As String
                                    If Not ConceptoRepercutible.Comentarios Is Nothing Then
                                        Comentarios = ConceptoRepercutible.Comentarios.ToString
                                        Dim ImportePotenciaP1 As String
                                        Dim ImportePotenciaP2 As String
                                        Dim ImportePotenciaP3 As String
                                        Dim ImportePotenciaP4 As String
                                        Dim ImportePotenciaP5 As String
                                        Dim ImportePotenciaP6 As String
                                        Dim ImporteConsumoP1 As String
                                        Dim ImporteConsumoP2 As String
                                        Dim ImporteConsumoP3 As String
                                        Dim ImporteConsumoP4 As String
                                        Dim ImporteConsumoP5 As String
                                        Dim ImporteConsumoP6 As String
                                        ' Comentarios is read as fixed-width text, used only if
                                        ' longer than 361 characters. The two characters at offset
                                        ' 4 hold the fraction. Six 14-character power fields start
                                        ' at offset 6, and six 14-character consumption fields
                                        ' start at offset 278.
                                        If Len(Comentarios) > 361 Then
                                            ImportePotenciaP1 = Comentarios.Substring(6, 14)
                                            ImportePotenciaP2 = Comentarios.Substring(20, 14)
                                            ImportePotenciaP3 = Comentarios.Substring(34, 14)
                                            ImportePotenciaP4 = Comentarios.Substring(48, 14)
                                            ImportePotenciaP5 = Comentarios.Substring(62, 14)
                                            ImportePotenciaP6 = Comentarios.Substring(76, 14)
                                            ImporteConsumoP1 = Comentarios.Substring(278, 14)
                                            ImporteConsumoP2 = Comentarios.Substring(292, 14)
                                            ImporteConsumoP3 = Comentarios.Substring(306, 14)
                                            ImporteConsumoP4 = Comentarios.Substring(320, 14)
                                            ImporteConsumoP5 = Comentarios.Substring(334, 14)
                                            ImporteConsumoP6 = Comentarios.Substring(348, 14)
                                            Fraccion = Comentarios.Substring(4, 2)
                                        Else
                                            ImportePotenciaP1 = ""
                                            ImportePotenciaP2 = ""
                                            ImportePotenciaP3 = ""
                                            ImportePotenciaP4 = ""
                                            ImportePotenciaP5 = ""
                                            ImportePotenciaP6 = ""
                                            ImporteConsumoP1 = ""
                                            ImporteConsumoP2 = ""
                                            ImporteConsumoP3 = ""
                                            ImporteConsumoP4 = ""
                                            ImporteConsumoP5 = ""
                                            ImporteConsumoP6 = ""
                                            Fraccion = 0
                                        End If

                                        If ImportePotenciaP1.Trim <> "" Then
                                            ImportePotencia = ImportePotenciaP1
                                        Else
                                            ImportePotencia = 0
                                        End If
                                        If ImportePotenciaP2.Trim <> "" Then
                                            If ImportePotenciaP2 > ImportePotencia Then
                                                ImportePotencia = ImportePotenciaP2
                                            End If
                                        End If
                                        If ImportePotenciaP3.Trim <> "" Then
                                            If ImportePotenciaP3 > ImportePotencia Then
                                                ImportePotencia = ImportePotenciaP3
                                            End If
                                        End If
                                        If ImportePotenciaP4.Trim <> "" Then
                                            If ImportePotenciaP4 > ImportePotencia Then
                                                ImportePotencia = ImportePotenciaP4
                                            End If
                                        End If
                                        If ImportePotenciaP5.Trim <> "" Then
                                            If ImportePotenciaP5 > ImportePotencia Then
                                                ImportePotencia = ImportePotenciaP5
                                            End If
                                        End If
                                        If ImportePotenciaP6.Trim <> "" Then
                                            If ImportePotenciaP6 > ImportePotencia Then
                                                ImportePotencia = ImportePotenciaP6
                                            End If
                                        End If
                                        ' Each non-blank consumption field replaces the previous
                                        ' one, so the last non-blank period wins, divided by 100:
                                        ' 00000000012345 becomes 123.45. A value beyond the
                                        ' Integer range throws and is reported by the catch around
                                        ' the concept loop.
                                        If ImporteConsumoP1.Trim <> "" Then
                                            ImporteConsumo = Integer.Parse(ImporteConsumoP1) / 100
                                        End If
                                        If ImporteConsumoP2.Trim <> "" Then
                                            ImporteConsumo = Integer.Parse(ImporteConsumoP2) / 100
                                        End If
                                        If ImporteConsumoP3.Trim <> "" Then
                                            ImporteConsumo = Integer.Parse(ImporteConsumoP3) / 100
                                        End If
                                        If ImporteConsumoP4.Trim <> "" Then
                                            ImporteConsumo = Integer.Parse(ImporteConsumoP4) / 100
                                        End If
                                        If ImporteConsumoP5.Trim <> "" Then
                                            ImporteConsumo = Integer.Parse(ImporteConsumoP5) / 100
                                        End If
                                        If ImporteConsumoP6.Trim <> "" Then
                                            ImporteConsumo = Integer.Parse(ImporteConsumoP6) / 100
                                        End If

                                        ImportePotencia = ImportePotencia / 1000
                                    End If

                                    ' When Comentarios is Nothing, both figures stay at 0 and the
                                    ' text shows 0.000 kW.
                                    dt1.Rows(0)("BOE2013TextoParametrosFacturacion") = "Parámetros Facturación: Del " & Format(ImportePotencia, "##0.000") & "kW y " & ImporteConsumo & " kWh."

                                    ' FechaDesde and FechaHasta come from the first two Items
                                    ' entries, matched by their element name and not by position.
                                    ' A date that appears in neither entry stays Nothing.
                                    If ConceptoRepercutible.ItemsElementName(0) = ItemsChoiceType.FechaDesde Then
                                        FechaDesde = ConceptoRepercutible.Items(0)
                                    Else
                                        If ConceptoRepercutible.ItemsElementName(0) = ItemsChoiceType.FechaHasta Then
                                            FechaHasta = ConceptoRepercutible.Items(0)
                                        End If
                                    End If
                                    If ConceptoRepercutible.ItemsElementName(1) = ItemsChoiceType.FechaDesde Then
                                        FechaDesde = ConceptoRepercutible.Items(1)
                                    Else
                                        If ConceptoRepercutible.ItemsElementName(1) = ItemsChoiceType.FechaHasta Then
                                            FechaHasta = ConceptoRepercutible.Items(1)
                                        End If
                                    End If
                                    ' Unless the distributor keeps F1 dates as they are, the start
                                    ' moves forward one day when EI is False, and the end moves
                                    ' forward one day when IE is True. Assigning the Date back to
                                    ' a String stores it in the current culture's format.
                                    If MantenerFechasF1 = False Then
                                        If EI = False Then
                                            FechaDesde = DateAdd(DateInterval.Day, 1, DateTime.Parse(FechaDesde))
                                        End If
                                        If IE = True Then
                                            FechaHasta = DateAdd(DateInterval.Day, 1, DateTime.Parse(FechaHasta))
                                        End If
                                    End If

                                    dt1.Rows(0)("BOE2013TextoPeriodoRegula") = "Periodo regularización: Del " & FechaDesde & " al " & FechaHasta
                                    ' The two-digit fraction field is shown without its leading
                                    ' zero, for example "03" becomes 3.
                                    dt1.Rows(0)("BOE2013TextoTotal") = "Cuantía Fracción " & Integer.Parse(Fraccion)
                                    ' A unit count below 1 is read as a share of one invoice, so
                                    ' 0.25 units prints 4 invoices to regularise.
                                    If ConceptoRepercutible.UnidadesConceptoRepercutible = 1 Then
                                        dt1.Rows(0)("BOE2013TextoNumeroFacturas") = "Nº facturas a regularizar: 1"
                                    Else
                                        dt1.Rows(0)("BOE2013TextoNumeroFacturas") = "Nº facturas a regularizar: " & CInt(1 / ConceptoRepercutible.UnidadesConceptoRepercutible)
                                    End If
                                    dt1.Rows(0)("BOE2013ImporteTotal") = ImporteConceptoRepercutible
                                    dt1.Rows(0)("BOE2013Fraccion") = Integer.Parse(Fraccion)
                                    dt1.Rows(0)("BOE2013Observaciones") = Comentarios
                                End If
                            Next
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "Welnerio")
                    End Try
                    ' Runs even when the concept loop failed partway, so columns already set for
                    ' this receipt are still saved.
                    da1.Update(dt1)
                    dt1.Dispose()
                Catch ex As Exception

                End Try
            Next
            ' Shown after the loop whatever happened, including rows that were skipped silently.
            MessageBox.Show("Proceso Completado Correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Returns True unless the tariff is marked "N" for reactive billing. The lookup only happens
    ''' for dates on or after the cutoff in the literal below; earlier dates and any error also give
    ''' True.
    ''' </summary>
    Public Function FacturarReactiva(Tarifa As String, Fecha As Date) As Boolean
        Dim resultado As Boolean = False
        Try
            resultado = True
            ' The literal string is converted to a Date with the current culture's rules, so its
            ' day and month order depends on that culture.
            Dim FechaPeajesRealActivaIntegrada As Date = "07/10/2018"

            If Fecha >= FechaPeajesRealActivaIntegrada Then
                ' Two steps: the XML tariff code is mapped to the internal tariff Codigo, and that
                ' code then keys the FacturarReactiva flag in TarifasML.
                Dim cmts As New SqlCommand("Select Codigo from TarifasAccesoCNE where empresa=@Empresa and TarifaXML=@Tarifa ", db)
                cmts.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmts.Parameters.Add("@Tarifa", SqlDbType.NVarChar).Value = Tarifa
                Dim das As New SqlDataAdapter(cmts)

                Dim dats As New DataTable
                das.Fill(dats)

                If dats.Rows.Count <> 0 Then
                    Dim cmd As New SqlCommand("Select FacturarReactiva from TarifasML where empresa=@Empresa and TarifaML=@Tarifa ", db)
                    cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                    cmd.Parameters.Add("@Tarifa", SqlDbType.Int).Value = dats.Rows(0)("Codigo")
                    Dim da1 As New SqlDataAdapter(cmd)
                    Dim dt1 As New DataTable
                    da1.Fill(dt1)
                    If dt1.Rows.Count <> 0 Then
                        If dt1.Rows(0)("FacturarReactiva") Is DBNull.Value = False Then
                            ' Only the exact value "N" turns billing off; a null, a missing row or
                            ' any other value keeps True.
                            If dt1.Rows(0)("FacturarREactiva") = "N" Then
                                resultado = False
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        Return resultado
    End Function

    ''' <summary>
    ''' Reads the company's HistoricoCierresFacturacion setting. The function is True only when the
    ''' stored value equals 1; no row, a null value or any error gives False.
    ''' </summary>
    Public Function HistoricoCierresFacturacion() As Boolean
        Try
            HistoricoCierresFacturacion = False
            Dim cmd As New SqlCommand("Select HistoricoCierresFacturacion from Empresa where codigoempresa=@Empresa  ", db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim da As New SqlDataAdapter(cmd)
            Dim dt As New DataTable
            da.Fill(dt)
            If dt.Rows.Count <> 0 Then
                If dt.Rows.Count <> 0 Then
                    If Not dt.Rows(0)("HistoricoCierresFacturacion") Is DBNull.Value Then
                        If dt.Rows(0)("HistoricoCierresFacturacion") = 1 Then
                            HistoricoCierresFacturacion = True
                        Else
                            HistoricoCierresFacturacion = False
                        End If
                    Else
                        HistoricoCierresFacturacion = False
                    End If
                End If
            End If
        Catch ex As Exception
            HistoricoCierresFacturacion = False
        End Try

    End Function

    ''' <summary>
    ''' Same pattern as HistoricoCierresFacturacion for the DevolucionRegularizadora column: True
    ''' only for a stored 1, and False for no row, a null value or any exception.
    ''' </summary>
    Public Function DevolucionRegularizadora() As Boolean
        Try
            DevolucionRegularizadora = False
            Dim cmd As New SqlCommand("Select DevolucionRegularizadora from Empresa where codigoempresa=@Empresa  ", db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim da As New SqlDataAdapter(cmd)
            Dim dt As New DataTable
            da.Fill(dt)
            If dt.Rows.Count <> 0 Then
                If dt.Rows.Count <> 0 Then
                    If Not dt.Rows(0)("DevolucionRegularizadora") Is DBNull.Value Then
                        If dt.Rows(0)("DevolucionRegularizadora") = 1 Then
                            DevolucionRegularizadora = True
                        Else
                            DevolucionRegularizadora = False
                        End If
                    Else
                        DevolucionRegularizadora = False
                    End If
                End If
            End If
        Catch ex As Exception
            DevolucionRegularizadora = False
        End Try

    End Function
End Class
