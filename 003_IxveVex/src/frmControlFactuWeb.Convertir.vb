' Generates one PDF per invoice selected in the grid by feeding invoice data into Crystal Reports
' templates, then records each result in FACTURASPDFCLIENTES. Convertir_Click first copies the
' printing data of every selected invoice into a work table named per company and user, using one
' SELECT ... INTO over many billing tables, and loads the EMPRESA and TEXTOFACTURA tables once. It
' then walks the selection. For each invoice it recreates a view filtered to that client and
' invoice, loads a report template only when the template path changes, binds three data tables
' and exports to disk. Errors do not stop the run: the handler logs them, marks the current
' invoice as failed and resumes. At the end a log file is written and opened if anything failed,
' and BorrarVista and BorrarTabla are called again on the view and work-table names.
Imports System.Data.SqlClient 'libreria de SQLSERVER
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Text.Encoding
Imports System.IO
Imports System.Xml.Serialization
Imports ClosedXML
Imports ClosedXML.Excel
Imports System.Threading.Thread


Partial Public Class frmControlFactuWeb
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles the Convertir button. For each selected grid row it reads the dtDatos columns
    ''' Factura, Cliente and NIF, plus AltaTension and VariosTipoReport when the three-model option
    ''' is off. It works through the shared connection db, which it opens on demand and never
    ''' closes.
    ''' </summary>
    Private Sub Convertir_Click(sender As Object, e As EventArgs) Handles Convertir.Click
        ' Every runtime error below jumps to error1, which appends a log line, flags both the
        ' batch and the current invoice as failed, and uses Resume Next to continue at the
        ' statement after the one that failed. One bad invoice therefore does not stop the batch,
        ' but the remaining statements for that invoice still run, including the
        ' FACTURASPDFCLIENTES update.
        On Error GoTo error1


        ' With nothing selected it returns before any table, view or file is touched.
        If gridDatos.SelectedRows.Count = 0 Then
            MessageBox.Show("No tiene seleccionada ninguna Factura", "Welnerio")
            Exit Sub
        End If
        ' CadenaError collects one line per trapped error, and ErrorGeneral decides at the end
        ' whether the log file is written; only the error1 handler changes either of them.
        Dim CadenaError As String = ""
        Dim ErrorGeneral As Boolean = False

        ' Any answer other than Yes leaves without side effects.
        If MessageBox.Show("¿Desea generar los PDF de las Facturas Seleccionadas?", "Welnerio", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Exit Sub


        ' Default template name. In the three-model branch it is replaced by a full .rpt path on
        ' the first invoice; in the other branch it is rebuilt for every invoice.
        Dim ReportActual As String = "FactML"
        ' The bar counts invoices: its maximum is the selection size and the loop sets Value to R
        ' + 1, so it reaches the maximum on the last invoice.
        pbr.Value = 0
        pbr.Maximum = gridDatos.SelectedRows.Count
        ' Refresh repaints the panel immediately, because the whole export runs on the UI thread
        ' and would otherwise hold back painting.
        PanelInformacion.Visible = True
        PanelInformacion.BringToFront()
        PanelInformacion.Refresh()


        Dim cmddatos As New SqlCommand
        Dim Fichero As String

        Dim i As Integer

        Dim cmdreport As SqlCommand
        Dim cmmd2 As SqlCommand
        Dim da2 As SqlDataAdapter
        Dim daTexto As SqlDataAdapter
        Dim dt2 As DataTable
        ' cmddatos runs on the shared connection and is reused, first for the SELECT ... INTO and
        ' then for each per-invoice CREATE VIEW.
        cmddatos.Connection = db

        Dim TensionActual As Integer = -1
        Dim CargaActual As Integer = 0
        Dim ModeloActual As String = "Z"
        Dim ModeloFicheroReport As String = "Y"
        ' reportADM keeps the loaded template across iterations and is replaced only when the
        ' template path changes.
        Dim reportADM As ReportDocument = Nothing
        Dim Consulta As String
        Dim TablaDatos As String
        ' Starts empty, so it differs from ReportActual on the first invoice and a template is
        ' always loaded before the first export.
        Dim ReportActualAnterior As String = ""


        ' The work table name ends with the trimmed company and user codes, so different users get
        ' separate tables; company 3 and user 12 give TmpControlFactuWeb312. SELECT ... INTO
        ' refuses a name that already exists, and BorrarTabla is called with this name before the
        ' table is created.
        TablaDatos = "TmpControlFactuWeb" & CodigoEmpresa.Trim() & CodigoUsuario.Trim()
        BorrarTabla(TablaDatos)
        ' Per-invoice view name, built with the same suffix; it is recreated for every invoice
        ' inside the loop.
        Dim VistaDatos As String = "consultarecibográfico" & CodigoEmpresa.Trim() & CodigoUsuario.Trim()

        Dim StrConsultaReport As String = ""

        ' Builds one WHERE fragment that matches every selected invoice by invoice number and
        ' client. With two rows, (invoice 100, client 7) and (invoice 101, client 8), the result
        ' is: and ((ReciboGrafico.NumFactura=100 and ReciboGrafico.CodAbonado=7) or
        ' (ReciboGrafico.NumFactura=101 and ReciboGrafico.CodAbonado=8)). The values are
        ' concatenated without quotes, so Factura and Cliente must hold numbers.
        For i = 0 To gridDatos.SelectedRows.Count - 1
            If i = 0 Then
                ' The first term opens an extra outer parenthesis, closed after the loop, so the
                ' whole OR chain stays grouped behind the leading and.
                StrConsultaReport = " and ((ReciboGrafico.NumFactura=" & dtDatos.Rows(gridDatos.SelectedRows.Item(i))("Factura") & " and ReciboGrafico.CodAbonado=" & dtDatos.Rows(gridDatos.SelectedRows.Item(i))("Cliente") & ")"
            Else
                StrConsultaReport = StrConsultaReport & " or (ReciboGrafico.NumFactura=" & dtDatos.Rows(gridDatos.SelectedRows.Item(i))("Factura") & " and ReciboGrafico.CodAbonado=" & dtDatos.Rows(gridDatos.SelectedRows.Item(i))("Cliente") & ")"


            End If
        Next
        ' Closes the outer parenthesis. The selection was checked to be non-empty, so a first term
        ' always exists to open it.
        StrConsultaReport = StrConsultaReport & ")"

        ' A single SELECT ... INTO flattens everything the templates print for an invoice into the
        ' work table. SELECT INTO needs unique column names, so ReciboGrafico columns that share a
        ' name with FacturaPeaje or Abonados columns are aliased: CodAbonadoGrafico,
        ' NumFacturaGrafico, BaseImponibleGrafico, IvaGrafico, the Abo_ names and ImporteLinea. As
        ' a result the unaliased CodAbonado and NumFactura come from FacturaPeaje. Ndomicilio1 and
        ' Ndomicilio2 join street, number and extensions with ISNULL, so a missing part becomes
        ' empty text rather than making the whole address NULL.
        Consulta = "SELECT ReciboGrafico.Empresa, ReciboGrafico.CodAbonado as CodAbonadoGrafico, ReciboGrafico.AñoLectura, ReciboGrafico.bimLectura, ReciboGrafico.NombreAbonado, ReciboGrafico.Nombre2Abonado, " &
       "ReciboGrafico.CodPostal1, ReciboGrafico.CodPostal2, ReciboGrafico.NumFactura as NumFacturaGrafico, ReciboGrafico.Fecha, ReciboGrafico.Poliza, ReciboGrafico.cnae, ReciboGrafico.periodo, " &
       "ReciboGrafico.Nif, ReciboGrafico.Nombrecalle, ReciboGrafico.numdomicilio, ReciboGrafico.extnumerodomici1, ReciboGrafico.[texto-ciudad], ReciboGrafico.[texto-ciudad1], " &
       "ReciboGrafico.nombretarifa, ReciboGrafico.boe, ReciboGrafico.pckw_ab, ReciboGrafico.pckwnoc, ReciboGrafico.textopotencia1, ReciboGrafico.textopotencia2, " &
       "ReciboGrafico.modo, ReciboGrafico.textodisriminador, ReciboGrafico.textoaltabaja, ReciboGrafico.numaltabaja, ReciboGrafico.fechalectura,ReciboGrafico.FechaLecturaAnt,ReciboGrafico.CodigoBarras,ReciboGrafico.R," &
       "ReciboGrafico.contadoractiva, ReciboGrafico.contadorreactiva, ReciboGrafico.textolibre, ReciboGrafico.potenciafacturar, ReciboGrafico.diasfacturar1, ReciboGrafico.ptspotencia, " &
       "ReciboGrafico.impuesto, ReciboGrafico.simpuesto, ReciboGrafico.coeficiente, ReciboGrafico.totalimpuesto, ReciboGrafico.talqreac, ReciboGrafico.baseimponible as BaseImponibleGrafico, " &
       "ReciboGrafico.iva as IvaGrafico, ReciboGrafico.importeiva, ReciboGrafico.importe, ReciboGrafico.pormorato, ReciboGrafico.porcarbon, ReciboGrafico.[ban2-nom], ReciboGrafico.dirpago1, " &
       "ReciboGrafico.dirpago2, ReciboGrafico.numcuenta, ReciboGrafico.plazo1, ReciboGrafico.plazo2, ReciboGrafico.CUPS, Abonados.Corte as Idioma, Abonados.acfactura, " &
       " FacturaPeaje.Año, FacturaPeaje.mes, FacturaPeaje.CodAbonado, FacturaPeaje.NumFactura, FacturaPeaje.ConsumoP1, FacturaPeaje.ConsumoP2, " &
       " FacturaPeaje.ConsumoP3, FacturaPeaje.ConsumoP4, FacturaPeaje.ConsumoP5, FacturaPeaje.ConsumoP6, FacturaPeaje.TotConsumoP1, FacturaPeaje.TotConsumoP2, FacturaPeaje.TotConsumoP3, " &
       " FacturaPeaje.TotConsumoP4, FacturaPeaje.TotConsumoP5, FacturaPeaje.TotConsumoP6, FacturaPeaje.LecturaMaxP1, FacturaPeaje.LecturaMaxP2, FacturaPeaje.LecturaMaxP3, FacturaPeaje.LecturaMaxP4, " &
       " FacturaPeaje.LecturaMaxP5, FacturaPeaje.LecturaMaxP6, FacturaPeaje.PotContP1, " &
       " FacturaPeaje.PotContP2, FacturaPeaje.PotContP3, FacturaPeaje.PotContP4, FacturaPeaje.PotContP5, " &
       " FacturaPeaje.PotContP6, FacturaPeaje.TextoPotP1, FacturaPeaje.TextoPotP2, FacturaPeaje.TextoPotP3, FacturaPeaje.TextoPotP4, FacturaPeaje.TextoPotP5, FacturaPeaje.TextoPotP6, " &
       " FacturaPeaje.ImportePotP1, FacturaPeaje.ImportePotP2, FacturaPeaje.ImportePotP3, FacturaPeaje.ImportePotP4, FacturaPeaje.ImportePotP5, " &
       " FacturaPeaje.ImportePotP6 , FacturaPeaje.TextoEnerP1, FacturaPeaje.TextoEnerP2, FacturaPeaje.TextoEnerP3, FacturaPeaje.TextoEnerP4, FacturaPeaje.TextoEnerP5, " &
       " FacturaPeaje.TextoEnerP6, FacturaPeaje.ImporteEnerP1, FacturaPeaje.ImporteEnerP2, FacturaPeaje.ImporteEnerP3, FacturaPeaje.ImporteEnerP4, FacturaPeaje.ImporteEnerP5, " &
       " FacturaPeaje.ImporteEnerP6, FacturaPeaje.TextP1, FacturaPeaje.TextP2, FacturaPeaje.TextP3, FacturaPeaje.TextP4, FacturaPeaje.TextP5, FacturaPeaje.TextP6, FacturaPeaje.TextoMaxP1, " &
       " FacturaPeaje.TextoMaxP2, FacturaPeaje.TextoMaxP3, FacturaPeaje.TextoMaxP4, FacturaPeaje.TextoMaxP5, FacturaPeaje.TextoMaxP6, FacturaPeaje.ImporteMaxP1, FacturaPeaje.ImporteMaxP2, " &
       " FacturaPeaje.ImporteMaxP3, FacturaPeaje.ImporteMaxP4, FacturaPeaje.ImporteMaxP5, FacturaPeaje.ImporteMaxP6, FacturaPeaje.[Tension Suministro], FacturaPeaje.NivelTension, FacturaPeaje.TransPropio, " &
       " FacturaPeaje.PotTrans, FacturaPeaje.CantRecP1, FacturaPeaje.CantRecP2, FacturaPeaje.CantRecP3, FacturaPeaje.CantRecP4, FacturaPeaje.CantRecP5, FacturaPeaje.CantRecP6 , FacturaPeaje.PerdidasP1, " &
       " FacturaPeaje.PerdidasP2, FacturaPeaje.PerdidasP3, FacturaPeaje.PerdidasP4, FacturaPeaje.PerdidasP5, FacturaPeaje.PerdidasP6, FacturaPeaje.TipoPeriodo, FacturaPeaje.AM, " &
       " FacturaPeaje.BaseImponible , FacturaPeaje.Iva, FacturaPeaje.CuotaIva, FacturaPeaje.Total, FacturaPeaje.EmpCualificadoPeaje, FacturaPeaje.CliCualificadoPeaje, FacturaPeaje.TextoReacP1, FacturaPeaje.TextoReacP2, " &
       " FacturaPeaje.TextoReacP3 , FacturaPeaje.TextoReacP4, FacturaPeaje.TextoReacP5, FacturaPeaje.TextoReacP6, FacturaPeaje.ImporteReacP1, FacturaPeaje.ImporteReacP2, FacturaPeaje.ImporteReacP3, FacturaPeaje.ImporteReacP4, " &
       " FacturaPeaje.ImporteReacP5 , FacturaPeaje.ImporteReacP6, FacturaPeaje.CuotaIE, " &
       " FacturaPeaje.DtoPotencia, FacturaPeaje.DifTarifaAcceso, " &
       " FacturaPeaje.LecturaP1Ant, FacturaPeaje.LecturaP2Ant, FacturaPeaje.LecturaP3Ant, FacturaPeaje.LecturaP4Ant, FacturaPeaje.LecturaP5Ant, FacturaPeaje.LecturaP6Ant, " &
       "FacturaPeaje.LecturaP1Act, FacturaPeaje.LecturaP2Act, FacturaPeaje.LecturaP3Act, FacturaPeaje.LecturaP4Act, FacturaPeaje.LecturaP5Act, FacturaPeaje.LecturaP6Act, " &
       "FacturaPeaje.LecturaReacP1Ant, FacturaPeaje.LecturaReacP2Ant, FacturaPeaje.LecturaReacP3Ant, FacturaPeaje.LecturaReacP4Ant, FacturaPeaje.LecturaReacP5Ant, FacturaPeaje.LecturaReacP6Ant, " &
       "FacturaPeaje.LecturaReacP1Act, FacturaPeaje.LecturaReacP2Act, FacturaPeaje.LecturaReacP3Act, FacturaPeaje.LecturaReacP4Act, FacturaPeaje.LecturaReacP5Act, FacturaPeaje.LecturaReacP6Act, " &
       " FacturaPeaje.ConsumoReacP1, FacturaPeaje.ConsumoReacP2, FacturaPeaje.ConsumoReacP3, FacturaPeaje.ConsumoReacP4, FacturaPeaje.ConsumoReacP5, FacturaPeaje.ConsumoReacP6, " &
       "FacturaPeaje.TotConsumoReacP1, FacturaPeaje.TotConsumoReacP2, FacturaPeaje.TotConsumoReacP3, FacturaPeaje.TotConsumoReacP4, FacturaPeaje.TotConsumoReacP5, FacturaPeaje.TotConsumoReacP6, " &
       "isnull(ReciboGrafico.nombreCalle,'') + '  ' + isnull(ReciboGrafico.NumDomicilio,'') + ' ' + isnull(ReciboGrafico.extnumerodomici1,'') + ' ' + isnull(ReciboGrafico.AmpExtension1,'')  AS Ndomicilio1, " &
       "isnull(ReciboGrafico.Domicilio2,'') + '  ' + isnull(ReciboGrafico.Num2Domicilio,'') + ' ' + isnull(ReciboGrafico.extnumerodomici2,'') + ' ' + isnull(ReciboGrafico.AmpExtension2,'') AS Ndomicilio2,Abonados.ReferenciaCatastral, " &
       " FacturaPeaje.ActExtraP1,FacturaPeaje.ActExtraP2,FacturaPeaje.ActExtraP3,FacturaPeaje.ActExtraP4,FacturaPeaje.ActExtraP5,FacturaPeaje.ActExtraP6,FacturaPeaje.ReacExtraP1,FacturaPeaje.ReacExtraP2,FacturaPeaje.ReacExtraP3,FacturaPeaje.ReacExtraP4,FacturaPeaje.ReacExtraP5,FacturaPeaje.ReacExtraP6,FacturaPeaje.ExtraTotalActiva,FacturaPeaje.ExtraTotalReactiva,FacturaPeaje.TextoExtraActiva,FacturaPeaje.TextoExtraReactiva, "
        ' The column list continues across several fragments. Each join point needs a comma,
        ' either at the end of the previous fragment or at the start of the next one; without it
        ' two column names would fuse. TextoExtra2 and ImporteExtra are not table-qualified, so
        ' they must exist in only one of the joined tables.
        Consulta = Consulta & " ReciboGrafico.Mes1, ReciboGrafico.Mes2, ReciboGrafico.Mes3, ReciboGrafico.Mes4, ReciboGrafico.Mes5, ReciboGrafico.Mes6, ReciboGrafico.An1, " &
       "ReciboGrafico.An2, ReciboGrafico.An3, ReciboGrafico.An4, ReciboGrafico.An5, ReciboGrafico.An6, ReciboGrafico.Con1, ReciboGrafico.Con2, ReciboGrafico.Con3, " &
       "ReciboGrafico.Con4, ReciboGrafico.Con5, ReciboGrafico.Con6, ReciboGrafico.SeñalAnterior, ReciboGrafico.SeñalActual, ReciboGrafico.NIFEmisora, " &
       "ReciboGrafico.Sufijo, ReciboGrafico.Referencia, ReciboGrafico.Identi, ReciboGrafico.[Energia-Cal], [ORDEN LIBRETAS].numlibreta, [ORDEN LIBRETAS].numorden, " &
       "ReciboGrafico.[e-dia], Abonados.OrdenFacturacion, ReciboGrafico.ConceptoAdicional, ReciboGrafico.ImporteAdicional, TextoExtra2, ImporteExtra, "

        ' Orden1, Orden2 and Orden3 are constant placeholders. Converting the empty string to
        ' nvarchar(100) gives Orden2 that type in the created table instead of the type of a bare
        ' empty literal. DomicilioFactu compares the house-number text with 0, so a NULL or zero
        ' NumeroFactu prints no number while 12 prints 12. EmpresasDistribuidoras.WebCCH is
        ' selected twice, and the second copy is named WebAccesoTG so the names stay unique.
        Consulta = Consulta & " FacturaPeaje.TextoDtoPotP1,FacturaPeaje.TextoDtoPotP2,FacturaPeaje.TextoDtoPotP3,FacturaPeaje.TextoDtoPotP4,FacturaPeaje.TextoDtoPotP5,FacturaPeaje.TextoDtoPotP6,FacturaPeaje.ImporteDtoPotP1,FacturaPeaje.ImporteDtoPotP2,FacturaPeaje.ImporteDtoPotP3,FacturaPeaje.ImporteDtoPotP4,FacturaPeaje.ImporteDtoPotP5,FacturaPeaje.ImporteDtoPotP6," &
          " FacturaPeaje.TextoDtoEnerP1,FacturaPeaje.TextoDtoEnerP2,FacturaPeaje.TextoDtoEnerP3,FacturaPeaje.TextoDtoEnerP4,FacturaPeaje.TextoDtoEnerP5,FacturaPeaje.TextoDtoEnerP6,FacturaPeaje.ImporteDtoEnerP1,FacturaPeaje.ImporteDtoEnerP2,FacturaPeaje.ImporteDtoEnerP3,FacturaPeaje.ImporteDtoEnerP4,FacturaPeaje.ImporteDtoEnerP5,FacturaPeaje.ImporteDtoEnerP6,Abonados.FechaAltaComer,Abonados.VencimientoContrato, " &
       " FacturaPeajeLineas.Linea,FacturaPeajeLineas.codigobiblioteca, FacturaPeajeLineas.Descripcion, FacturaPeajeLineas.Cantidad, FacturaPeajeLineas.PrecioUnitario, FacturaPeajeLineas.Importe as ImporteLinea,RecibosCaja.situacion_efecto  " &
       ",ReciboGrafico.Base1,ReciboGrafico.Base2,ReciboGrafico.Iva1,ReciboGrafico.Iva2,ReciboGrafico.Cuota1,ReciboGrafico.Cuota2,ReciboGrafico.Mes7,ReciboGrafico.Mes8,ReciboGrafico.Mes9,ReciboGrafico.Mes10,ReciboGrafico.Mes11,ReciboGrafico.Mes12,ReciboGrafico.An7,ReciboGrafico.An8,ReciboGrafico.An9,ReciboGrafico.An10,ReciboGrafico.An11,ReciboGrafico.An12,ReciboGrafico.Con7,ReciboGrafico.Con8,ReciboGrafico.Con9,ReciboGrafico.Con10,ReciboGrafico.Con11,ReciboGrafico.Con12,Abonados.NombreAbonado as Abo_NombreAbonado,Abonados.NombreTitular as Abo_NombreTitular,ReciboGrafico.NombreFactu as Abo_NombreFactu,Abonados.NombreEnvio as Abo_NombreEnvio,Abonados.NombrePagador as Abo_NombrePagador,Abonados.nif as Abo_Nif,ReciboGrafico.DNIFactu as Abo_DNIFactu,Abonados.DNIEnvio as Abo_DNIEnvio,Abonados.DNIPagador as Abo_DniPagador,EmpresasDistribuidoras.TelefonoAverias,ReciboGrafico.BOE2012Texto42011,ReciboGrafico.BOE2012Texto12012,ReciboGrafico.BOE2012TextoTotal,ReciboGrafico.BOE2012Consumo42011, " &
       "ReciboGrafico.BOE2012Consumo12012,ReciboGrafico.BOE2012ConsumoTotal,ReciboGrafico.BOE2012Importe42011,ReciboGrafico.BOE2012Importe12012,ReciboGrafico.BOE2012ImporteTotal   " &
       ",ReciboGrafico.BOE2012TextoAbril,ReciboGrafico.BOE2012ConsumoAbril,ReciboGrafico.BOE2012ImporteAbril, FacturaPeaje.TextoEnerAccesoP1, FacturaPeaje.TextoEnerAccesoP2, FacturaPeaje.TextoEnerAccesoP3, FacturaPeaje.TextoEnerAccesoP4, " &
       "FacturaPeaje.TextoEnerAccesoP5, FacturaPeaje.TextoEnerAccesoP6, FacturaPeaje.ImporteEnerAccesoP1, FacturaPeaje.ImporteEnerAccesoP2, FacturaPeaje.ImporteEnerAccesoP3, FacturaPeaje.ImporteEnerAccesoP4, " &
       "FacturaPeaje.ImporteEnerAccesoP5, FacturaPeaje.ImporteEnerAccesoP6, FacturaPeaje.PrecioEnerAccesoP1, FacturaPeaje.PrecioEnerAccesoP2, FacturaPeaje.PrecioEnerAccesoP3, " &
       "FacturaPeaje.PrecioEnerAccesoP4, FacturaPeaje.PrecioEnerAccesoP5, FacturaPeaje.PrecioEnerAccesoP6, " &
       " FacturaPeaje.PrecioPotP1, FacturaPeaje.PrecioPotP2, FacturaPeaje.PrecioPotP3, FacturaPeaje.PrecioPotP4, FacturaPeaje.PrecioPotP5, " &
       "FacturaPeaje.PrecioPotP6, FacturaPeaje.PrecioEnerP1, FacturaPeaje.PrecioEnerP2, FacturaPeaje.PrecioEnerP3, FacturaPeaje.PrecioEnerP4, " &
       "FacturaPeaje.PrecioEnerP5, FacturaPeaje.PrecioEnerP6, " &
       " FacturaPeaje.PotFactP1, FacturaPeaje.PotFactP2, FacturaPeaje.PotFactP3, FacturaPeaje.PotFactP4, FacturaPeaje.PotFactP5, " &
       "FacturaPeaje.PotFactP6, ReciboGrafico.FechaVencimiento, ReciboGrafico.TextoNoche, " &
       "FacturaPeaje.TextoPotAccesoP1,FacturaPeaje.TextoPotAccesoP2,FacturaPeaje.TextoPotAccesoP3,FacturaPeaje.TextoPotAccesoP4,FacturaPeaje.TextoPotAccesoP5,FacturaPeaje.TextoPotAccesoP6,FacturaPeaje.ImportePotAccesoP1,FacturaPeaje.ImportePotAccesoP2,FacturaPeaje.ImportePotAccesoP3, " &
       " FacturaPeaje.ImportePotAccesoP4, FacturaPeaje.ImportePotAccesoP5, FacturaPeaje.ImportePotAccesoP6, FacturaPeaje.PrecioPotAccesoP1, FacturaPeaje.PrecioPotAccesoP2, FacturaPeaje.PrecioPotAccesoP3, " &
       "FacturaPeaje.PrecioPotAccesoP4, FacturaPeaje.PrecioPotAccesoP5, FacturaPeaje.PrecioPotAccesoP6, " &
       " EmpresasDistribuidoras.TelefonoSeguridad ,ReciboGrafico.NombreTitular, ReciboGrafico.DireccionTitular as DireccionCompletaTitular, ReciboGrafico.CodPostalTitular, ReciboGrafico.CiudadTitular, " &
       "ReciboGrafico.TextoBOEATR, " &
       " Abonados.Observaciones,Abonados.Dictamen,ReciboGrafico.AnulaaFra,ReciboGrafico.AnuladaPorFra,Abonados.ReferenciaExt1,Tablafpago.[fpa-text] as TextoFPago, " &
       " ReciboGrafico.Mes13,ReciboGrafico.Mes14,ReciboGrafico.An13,ReciboGrafico.An14,ReciboGrafico.Con13,ReciboGrafico.Con14,ReciboGrafico.TipoFacturaBOE,ReciboGrafico.Telegestion,ReciboGrafico.FechaCargo,ReciboGrafico.NombreTarifaPeaje, " &
       " ReciboGrafico.CodigoTarifaPeaje,ReciboGrafico.TextoPotPrecio1,ReciboGrafico.TextoPotPrecio2,ReciboGrafico.ImportePotPrecio1,ReciboGrafico.ImportePotPrecio2,EmpresasDistribuidoras.Nombre as NombreEmpresaDistribuidora,ReciboGrafico.TextoPeajePotPrecio1,ReciboGrafico.TextoPeajePotPrecio2,ReciboGrafico.ImportePeajePotPrecio1,ReciboGrafico.ImportePeajePotPrecio2,FacturaPeaje.ConsumoElevadoP1,FacturaPeaje.ConsumoElevadoP2,FacturaPeaje.ConsumoElevadoP3,FacturaPeaje.ConsumoElevadoP4,FacturaPeaje.ConsumoElevadoP5,FacturaPeaje.ConsumoElevadoP6,FacturaPeaje.TextoEnergiaConstanteP1,FacturaPeaje.TextoEnergiaConstanteP2,FacturaPeaje.TextoEnergiaConstanteP3,FacturaPeaje.TextoEnergiaConstanteP4,FacturaPeaje.TextoEnergiaConstanteP5,FacturaPeaje.TextoEnergiaConstanteP6,FacturaPeaje.ImporteEnergiaConstanteP1,FacturaPeaje.ImporteEnergiaConstanteP2,FacturaPeaje.ImporteEnergiaConstanteP3,FacturaPeaje.ImporteEnergiaConstanteP4,FacturaPeaje.ImporteEnergiaConstanteP5,FacturaPeaje.ImporteEnergiaConstanteP6, " &
       " FacturaPeaje.IndexadoGrupo, FacturaPeaje.IndexadoTexto, FacturaPeaje.IndexadoImporte,FacturaPeaje.ImporteEnergiaRenovacionP1,FacturaPeaje.ImporteEnergiaRenovacionP2,FacturaPeaje.ImporteEnergiaRenovacionP3,FacturaPeaje.ImporteEnergiaRenovacionP4,FacturaPeaje.ImporteEnergiaRenovacionP5,FacturaPeaje.ImporteEnergiaRenovacionP6,FacturaPeaje.ImportePotenciaRenovacionP1,FacturaPeaje.ImportePotenciaRenovacionP2,FacturaPeaje.ImportePotenciaRenovacionP3,FacturaPeaje.ImportePotenciaRenovacionP4,FacturaPeaje.ImportePotenciaRenovacionP5,FacturaPeaje.ImportePotenciaRenovacionP6, " &
       " EmpresasDistribuidoras.Propia,ReclamacionesFacturasTextos.Conserjeria,ReclamacionesFacturasTextos.Comunidad,ReclamacionesFacturasTextos.Telefono,ReclamacionesFacturasTextos.PaginaWeb,ReclamacionesFacturasTextos.EntidadAlternativa,ReclamacionesFacturasTextos.TelefonoEA, " &
       " ReciboGrafico.CargoIndexadoPotencia,ReciboGrafico.CargoIndexadoEnergia,ReciboGrafico.PrecioIndexadoP1,ReciboGrafico.PrecioIndexadoP2,ReciboGrafico.PrecioIndexadoP3,  " &
       " 0  as Orden1,convert(nvarchar(100),'') as Orden2,0  as Orden3,FacturaElectronicatextos.OficinaContable,FacturaElectronicatextos.OficinaContableAbreviado,FacturaElectronicatextos.OrganosGestor,FacturaElectronicatextos.OrganosGestorAbreviado,FacturaElectronicatextos.UnidadTramitadora,FacturaElectronicatextos.UnidadTramitadoraAbreviado, Abonados.TalqReac as CodAlquiler, TablaIvaEmp.TipoIva,EmpresasDistribuidoras.WebCCH, ReciboGrafico.PrecioAlquilerDia, isnull(DOMICILIOSFactu.nombreCalle,'') + '  ' + (case convert(nvarchar(10),isnull(ABONADOS.NumeroFactu,'')) when 0 then '' else convert(nvarchar(10),isnull(ABONADOS.NumeroFactu,'')) End) + ' ' +  isnull(ABONADOS.ExtensionFactu,'') as DomicilioFactu,Abonados.CodPostalFactu,CiudadesFactu.[texto-ciudad] as CiudadFactu,Abonados.NombreFactu, EmpresasDistribuidoras.WebCCH as WebAccesoTG,   " &
       " ReciboGrafico.ImporteFamilia1, ReciboGrafico.ImporteFamilia2, ReciboGrafico.ImporteFamilia3, ReciboGrafico.ImporteFamilia4, ReciboGrafico.ImporteFamilia5, ReciboGrafico.ImporteFamilia6, ReciboGrafico.ImporteFamilia7, ReciboGrafico.ImporteFamilia8, ReciboGrafico.ImporteFamilia9, ReciboGrafico.ImporteFamilia10, ReciboGrafico.ImporteFamilia11, " &
       "ReciboGrafico.ImporteFamilia12, ReciboGrafico.ImporteFamilia99, " &
       " ReciboGrafico.kWhContratados,ReciboGrafico.kWhConsumidosTotales,ReciboGrafico.SaldokWh," &
       "ReciboGrafico.BOE2013TextoPeriodoRegula,ReciboGrafico.BOE2013TextoParametrosFacturacion,ReciboGrafico.BOE2013TextoNumeroFacturas,ReciboGrafico.BOE2013Texto12013,ReciboGrafico.BOE2013Texto42013,ReciboGrafico.BOE2013TextoTotal,ReciboGrafico.BOE2013Importe12013,ReciboGrafico.BOE2013Importe42013,ReciboGrafico.BOE2013ImporteTotal,ReciboGrafico.BOE2013TextoSuplemento,ReciboGrafico.TextoBonosocial,ReciboGrafico.TextoPotencia22,ReciboGrafico.ConceptoAdicionalExtraSinIVA1,ReciboGrafico.ConceptoAdicionalExtraSinIVA2,REciboGrafico.ImporteAdicionalExtraSinIVA1,ReciboGrafico.ImporteAdicionalExtraSinIVA2,ReciboGrafico.TextoPlazoBS,ReciboGrafico.SerieContadorActiva,ReciboGrafico.RectificaaFra" &
        ",FacturaPeaje.p1preciopotenciaAño,FacturaPeaje.p2preciopotenciaAño,FacturaPeaje.p3preciopotenciaAño,FacturaPeaje.p4preciopotenciaAño,FacturaPeaje.p5preciopotenciaAño,FacturaPeaje.p6preciopotenciaAño" &
        ",GruposFacturacion.Descripcion as DesGrupo,Agentes.Nombre,ReciboGrafico.TextoREcargoCor,REciboGrafico.ImporteREcargoCor,ReciboGrafico.Tarifa,ReciboGrafico.OrdenPeaje,ReciboGrafico.iban,Abonados.idcontrato,ReciboGrafico.PrecioHonorariosP1,ReciboGrafico.PrecioHonorariosP2,ReciboGrafico.PrecioHonorariosP3,ReciboGrafico.PrecioHonorariosP4,ReciboGrafico.PrecioHonorariosP5,ReciboGrafico.PrecioHonorariosP6  "

        ' From here on, every fragment begins with its own comma because the fragment before it
        ' ends without one.
        Consulta = Consulta & ",ReciboGrafico.Autoconsumo,FacturaPeaje.ExcedenteP1,FacturaPeaje.ExcedenteP2,FacturaPeaje.ExcedenteP3,FacturaPeaje.ExcedenteP4,FacturaPeaje.ExcedenteP5,FacturaPeaje.ExcedenteP6," &
        " FacturaPeaje.PrecioExcedenteP1,FacturaPeaje.PrecioExcedenteP2,FacturaPeaje.PrecioExcedenteP3,FacturaPeaje.PrecioExcedenteP4,FacturaPeaje.PrecioExcedenteP5,FacturaPeaje.PrecioExcedenteP6," &
        "FacturaPeaje.ImporteExcedenteP1,FacturaPeaje.ImporteExcedenteP2,FacturaPeaje.ImporteExcedenteP3,FacturaPeaje.ImporteExcedenteP4,FacturaPeaje.ImporteExcedenteP5,FacturaPeaje.ImporteExcedenteP6," &
        "FacturaPeaje.TextoExcedenteP1,FacturaPeaje.TextoExcedenteP2,FacturaPeaje.TextoExcedenteP3,FacturaPeaje.TextoExcedenteP4,FacturaPeaje.TextoExcedenteP5,FacturaPeaje.TextoExcedenteP6," &
        "FacturaPeaje.TextoExcedenteNoCompP1,FacturaPeaje.TextoExcedenteNoCompP2,FacturaPeaje.TextoExcedenteNoCompP3,FacturaPeaje.TextoExcedenteNoCompP4,FacturaPeaje.TextoExcedenteNoCompP5,FacturaPeaje.TextoExcedenteNoCompP6," &
        "FacturaPeaje.ImporteExcedenteNoCompP1,FacturaPeaje.ImporteExcedenteNoCompP2,FacturaPeaje.ImporteExcedenteNoCompP3,FacturaPeaje.ImporteExcedenteNoCompP4,FacturaPeaje.ImporteExcedenteNoCompP5,FacturaPeaje.ImporteExcedenteNoCompP6 "

        Consulta = Consulta & " ,Abonados.AplazamientoPagoFacturas,Abonados.FechaIniAplazamientoPagoFacturas,Abonados.FechaFinAplazamientoPagoFacturas "
        Consulta = Consulta & " ,ReciboGrafico.Regularizadora,Facturapeaje.ImporteEnerActivaP1,FacturaPeaje.ImporteEnerActivaP2,Facturapeaje.ImporteEnerActivaP3,Facturapeaje.ImporteEnerActivaP4,Facturapeaje.ImporteEnerActivaP5,Facturapeaje.ImporteEnerActivaP6,Facturapeaje.ImporteEnerAccesoActivaP1,Facturapeaje.ImporteEnerAccesoActivaP2,Facturapeaje.ImporteEnerAccesoActivaP3,Facturapeaje.ImporteEnerAccesoActivaP4,Facturapeaje.ImporteEnerAccesoActivaP5,Facturapeaje.ImporteEnerAccesoActivaP6,Facturapeaje.ImporteEnerReActivaP1,Facturapeaje.ImporteEnerReActivaP2,Facturapeaje.ImporteEnerReActivaP3,Facturapeaje.ImporteEnerReActivaP4,Facturapeaje.ImporteEnerReActivaP5,Facturapeaje.ImporteEnerReActivaP6,FacturaPeaje.ConsumoRegularizadoActivaP1,FacturaPeaje.ConsumoRegularizadoActivaP2,FacturaPeaje.ConsumoRegularizadoActivaP3,FacturaPeaje.ConsumoRegularizadoActivaP4,FacturaPeaje.ConsumoRegularizadoActivaP5,FacturaPeaje.ConsumoRegularizadoActivaP6,FacturaPeaje.BonoSocialRegularizado "
        ' ExisteCodigoQR holds the first ten characters of ReciboGrafico.CodigoQr. It is empty
        ' when CodigoQr is NULL or empty, which gives a short value that tells whether QR text
        ' exists.
        Consulta = Consulta & " ,FacturaPeaje.TextoPotInfAñoP1,FacturaPeaje.TextoPotInfAñoP2,FacturaPeaje.TextoPotInfAñoP3,FacturaPeaje.TextoPotInfAñoP4,FacturaPeaje.TextoPotInfAñoP5,FacturaPeaje.TextoPotInfAñoP6,FacturaPeaje.ImportePotInfAñoP1,FacturaPeaje.ImportePotInfAñoP2,FacturaPeaje.ImportePotInfAñoP3,FacturaPeaje.ImportePotInfAñoP4,FacturaPeaje.ImportePotInfAñoP5,FacturaPeaje.ImportePotInfAñoP6,FacturaPeaje.PrecioPotInfAñoP1,FacturaPeaje.PrecioPotInfAñoP2,FacturaPeaje.PrecioPotInfAñoP3,FacturaPeaje.PrecioPotInfAñoP4,FacturaPeaje.PrecioPotInfAñoP5,FacturaPeaje.PrecioPotInfAñoP6,FacturaPeaje.TextoEnerCapacitivaP6,FacturaPeaje.TotConsumoCapacitivaP6,FacturaPeaje.PrecioEnerCapacitivaP6,FacturaPeaje.ImporteEnerCapacitivaP6,FacturaPeaje.TextoCargoEnerP1,FacturaPeaje.TextoCargoEnerP2,FacturaPeaje.TextoCargoEnerP3,FacturaPeaje.TextoCargoEnerP4,FacturaPeaje.TextoCargoEnerP5,FacturaPeaje.TextoCargoEnerP6,FacturaPeaje.PrecioCargoEnerP1,FacturaPeaje.PrecioCargoEnerP2,FacturaPeaje.PrecioCargoEnerP3,FacturaPeaje.PrecioCargoEnerP4, FacturaPeaje.PrecioCargoEnerP5,FacturaPeaje.PrecioCargoEnerP6,FacturaPeaje.importecargoenerp1,FacturaPeaje.ImporteCargoEnerP2,FacturaPeaje.ImporteCargoEnerP3,FacturaPeaje.ImporteCargoEnerP4,FacturaPeaje.ImporteCargoEnerP5,FacturaPeaje.ImporteCargoEnerP6,FacturaPeaje.TextoCargoPotP1,FacturaPeaje.TextoCargoPotP2,FacturaPeaje.TextoCargoPotP3,FacturaPeaje.TextoCargoPotP4,FacturaPeaje.TextoCargoPotP5,FacturaPeaje.TextoCargoPotP6,FacturaPeaje.PrecioCargoPotP1,FacturaPeaje.PrecioCargoPotP2,FacturaPeaje.PrecioCargoPotP3,FacturaPeaje.PrecioCargoPotP4,FacturaPeaje.PrecioCargoPotP5,FacturaPeaje.PrecioCargoPotP6,FacturaPeaje.ImporteCargoPotP1,FacturaPeaje.ImporteCargoPotP2,FacturaPeaje.ImporteCargoPotP3,FacturaPeaje.ImporteCargoPotP4,FacturaPeaje.ImporteCargoPotP5,FActuraPeaje.ImporteCargoPotP6,ReciboGrafico.RecargoInfAno " &
            ",ReciboGrafico.RecargoInfAnoRegula,FacturaPeaje.TextoPotInfAñoRegulaP1,FacturaPeaje.TextoPotInfAñoRegulaP2,FacturaPeaje.TextoPotInfAñoRegulaP3,FacturaPeaje.TextoPotInfAñoRegulaP4,FacturaPeaje.TextoPotInfAñoRegulaP5,FacturaPeaje.TextoPotInfAñoRegulaP6,FacturaPeaje.PrecioPotInfAñoRegulaP1,FacturaPeaje.PrecioPotInfAñoRegulaP2,FacturaPeaje.PrecioPotInfAñoRegulaP3,FacturaPeaje.PrecioPotInfAñoRegulaP4,FacturaPeaje.PrecioPotInfAñoRegulaP5,FacturaPeaje.PrecioPotInfAñoRegulaP6,FacturaPeaje.ImportePotInfAñoRegulaP1,FacturaPeaje.ImportePotInfAñoRegulaP2,FacturaPeaje.ImportePotInfAñoRegulaP3,FacturaPeaje.ImportePotInfAñoRegulaP4,FacturaPeaje.ImportePotInfAñoRegulaP5,FacturaPeaje.ImportePotInfAñoRegulaP6 " &
            ",FacturaPeaje.salidap1ant,FacturaPeaje.salidap2ant,FacturaPeaje.salidap3ant,FacturaPeaje.salidap4ant,FacturaPeaje.salidap5ant,FacturaPeaje.salidap6ant,FacturaPeaje.salidap1act,FacturaPeaje.salidap2act,FacturaPeaje.salidap3act,FacturaPeaje.salidap4act,FacturaPeaje.salidap5act,FacturaPeaje.salidap6act,FacturaPeaje.salidap1consumo,FacturaPeaje.salidap2consumo,FacturaPeaje.salidap3consumo,FacturaPeaje.salidap4consumo,FacturaPeaje.salidap5consumo,FacturaPeaje.salidap6consumo,ReciboGrafico.PotenciaMaxAñoP1,ReciboGrafico.PotenciaMaxAñoP2,ReciboGrafico.PotenciaMaxAñoP3,ReciboGrafico.PotenciaMaxAñoP4,ReciboGrafico.PotenciaMaxAñoP5,ReciboGrafico.PotenciaMaxAñoP6,ReciboGrafico.FechaInicioPotencia,ReciboGrafico.CodigoQr,ReciboGrafico.CodigoQRImagen,left(isnull(recibografico.codigoqr,''),10) as ExisteCodigoQR,Abonados.Agente "

        Consulta = Consulta & ",FacturaPeaje.ImportePagoTDAP1,FacturaPeaje.TextoPagoTDAP1,FacturaPeaje.ImportePagoTDAP2,FacturaPeaje.TextoPagoTDAP2,FacturaPeaje.ImportePagoTDAP3,FacturaPeaje.TextoPagoTDAP3,FacturaPeaje.ImportePagoTDAP4,FacturaPeaje.TextoPagoTDAP4,FacturaPeaje.ImportePagoTDAP5,FacturaPeaje.TextoPagoTDAP5,FacturaPeaje.ImportePagoTDAP6,FacturaPeaje.TextoPagoTDAP6 "
        Consulta = Consulta & ",FacturaPeaje.ImporteExcedenteBolsaP1,FacturaPeaje.ImporteExcedenteBolsaP2,FacturaPeaje.ImporteExcedenteBolsaP3,FacturaPeaje.ImporteExcedenteBolsaP4,FacturaPeaje.ImporteExcedenteBolsaP5,FacturaPeaje.ImporteExcedenteBolsaP6,FacturaPeaje.TextoExcedenteBolsaP1,FacturaPeaje.TextoExcedenteBolsaP2,FacturaPeaje.TextoExcedenteBolsaP3,FacturaPeaje.TextoExcedenteBolsaP4,FacturaPeaje.TextoExcedenteBolsaP5,FacturaPeaje.TextoExcedenteBolsaP6 "
        Consulta = Consulta & ",FacturaPeaje.precioajustegasp1,FacturaPeaje.precioajustegasp2,FacturaPeaje.precioajustegasp3,FacturaPeaje.precioajustegasp4,FacturaPeaje.precioajustegasp5,FacturaPeaje.precioajustegasp6 "
        ' QRVeriFactu and tieneqr come from the rf OUTER APPLY further down; both are NULL when no
        ' RegistroFacturacion row matches.
        Consulta = Consulta & ",ReciboGrafico.BolsaPendienteP1,ReciboGrafico.BolsaPendienteP2,ReciboGrafico.BolsaPendienteP3,ReciboGrafico.BolsaPendienteP4,ReciboGrafico.BolsaPendienteP5,ReciboGrafico.BolsaPendienteP6,Abonados.IsAjusteCapGas" &
                             ",ReciboGrafico.PromedioAjuste,ReciboGrafico.EfectoReductor,EfectoReductorBOE2022.OmieYArticulo3,EfectoReductorBOE2022.OmieYArticulo7" &
                             ",ReciboGrafico.ConsumoMedioCP,ReciboGrafico.ObservacionesFactura,ReciboGrafico.PrecioUnico" &
                             ",ReciboGrafico.BolsaPendienteProxP1,ReciboGrafico.BolsaPendienteProxP2,ReciboGrafico.BolsaPendienteProxP3,ReciboGrafico.BolsaPendienteProxP4,ReciboGrafico.BolsaPendienteProxP5,ReciboGrafico.BolsaPendienteProxP6,Abonados.Saludo" &
                             ",FacturaPeaje.AutoconsumoP1,FacturaPeaje.AutoconsumoP2,FacturaPeaje.AutoconsumoP3,FacturaPeaje.AutoconsumoP4,FacturaPeaje.AutoconsumoP5,FacturaPeaje.AutoconsumoP6" &
                             ",FacturaPeaje.GenNetaP1,FacturaPeaje.GenNetaP2,FacturaPeaje.GenNetaP3,FacturaPeaje.GenNetaP4,FacturaPeaje.GenNetaP5,FacturaPeaje.GenNetaP6,rf.CodigoQRImagen AS QRVeriFactu,rf.tieneqr   "


        ' INTO creates the work table from the column list. ReciboGrafico drives the rows and
        ' every other table is LEFT JOINed, so an invoice without FacturaPeaje data still produces
        ' a row. That row has NULLs there and also in the Abonados columns, which are joined on
        ' FacturaPeaje. FacturaPeajeLineas adds one row per invoice line, repeating the header
        ' columns. The complaint province is ProvinciaTitular when dnifactu is NULL or empty,
        ' otherwise ProvinciaFactu, and the texts row is the lowest codigoreclamacion for it.
        Consulta = Consulta & " into " & TablaDatos & " From ((((ReciboGrafico " &
            "LEFT Join FacturaPeaje on" &
            " (ReciboGrafico.empresa = FacturaPeaje.empresa) and (ReciboGrafico.añolectura = FacturaPeaje.año) " &
            "and (ReciboGrafico.bimlectura = FacturaPeaje.mes) and (ReciboGrafico.codAbonado = FacturaPeaje.codabonado) " &
            "and (ReciboGrafico.NumFactura = FacturaPeaje.NumFactura)) LEFT JOIN Abonados on FacturaPeaje.Empresa=Abonados.Empresa " &
            "and FacturaPeaje.CodAbonado=Abonados.CodAbonado) left join FacturaElectronicatextos on Abonados.empresa=FacturaElectronicatextos.empresa and Abonados.FacturaElectronicaManual=FacturaElectronicatextos.Codigo LEFT JOIN FacturaPeajeLineas on FacturaPeaje.Empresa=FacturaPeajeLineas.Empresa and FacturaPeaje.Año=FActuraPeajeLineas.Año and FacturaPeaje.Mes=FActuraPeajeLineas.Mes" &
        " and FacturaPeaje.CodAbonado=FActuraPeajeLineas.CodAbonado and FacturaPeaje.NumFactura=FActuraPeajeLineas.NumFactura) left join RecibosCaja" &
        " on ReciboGrafico.empresa=RecibosCaja.codigo_empresa and ReciboGrafico.CodAbonado=RecibosCaja.codigo_cliente and ReciboGrafico.NumFactura=RecibosCaja.Numero_Recibo LEFT JOIN [ORDEN LIBRETAS] " &
        "ON ReciboGrafico.Empresa = [ORDEN LIBRETAS].empresa AND ReciboGrafico.CodAbonado = [ORDEN LIBRETAS].codabonado) left join EmpresasDistribuidoras " &
        "on FacturaPeaje.empresa=EmpresasDistribuidoras.empresa and FacturaPeaje.EmpCualificadoPeaje=EmpresasDistribuidoras.codigo LEFT JOIN Tablafpago " &
        "ON ReciboGrafico.[ENERGIA-CAL] = Tablafpago.[fpa-cod] AND ReciboGrafico.Empresa = Tablafpago.[fpa-emp] left join ReclamacionesFacturasProvincias" &
        " on Abonados.empresa=ReclamacionesFacturasProvincias.empresa and (case isnull(Abonados.dnifactu,'') when '' then Abonados.ProvinciaTitular else Abonados.ProvinciaFactu end)=ReclamacionesFacturasProvincias.Provincia " &
        "left join ReclamacionesFacturasTextos on ReclamacionesFacturasProvincias.empresa=ReclamacionesFacturasTextos.empresa and ReclamacionesFacturasTextos.Codigo =(Select min(codigoreclamacion) from ReclamacionesFacturasProvincias as R1 where Abonados.empresa=R1.empresa and (case isnull(Abonados.dnifactu,'') when '' then ProvinciaTitular else Abonados.ProvinciaFactu end)=R1.Provincia) left join TablaIvaEmp" &
        " on Abonados.empresa=TablaIvaEmp.[iva-emp] and Abonados.TipoIva=TablaIvaEmp.[iva-cla] left join Domicilios as DomiciliosFactu on Abonados.empresa=DomiciliosFactu.empresa and Abonados.CiudadFactu=DomiciliosFactu.Ciudad " &
        "and Abonados.CalleFactu=DomiciliosFactu.Codigo  left join Ciudades as CiudadesFactu on Abonados.empresa=CiudadesFactu.empresa " &
        "and Abonados.CiudadFactu=CiudadesFactu.Codigo "

        ' EfectoReductorBOE2022 is matched on the year and month one month before the reading
        ' date, so a reading taken in January picks the December row of the previous year.
        Consulta = Consulta & "left join GruposFacturacion on ReciboGrafico.empresa=GruposFacturacion.empresa and ReciboGrafico.[e-dia]=GruposFacturacion.codigo " &
            "left join Agentes on Abonados.empresa=Agentes.empresa and Abonados.agente=Agentes.numero " &
            "left join EfectoReductorBOE2022 on ReciboGrafico.empresa=EfectoReductorBOE2022.empresa and year(DATEADD(MM, -1, ReciboGrafico.fechalectura))=EfectoReductorBOE2022.año and month(DATEADD(MM, -1, ReciboGrafico.fechalectura))=EfectoReductorBOE2022.mes "
        ' For each invoice, OUTER APPLY picks the RegistroFacturacion row of series ENERGIA with
        ' the highest Codigo. TieneQR is 1 when that row has a QR image and 0 when the image is
        ' NULL. When no row matches, the invoice row is still kept and both columns are NULL.
        Consulta = Consulta & " OUTER APPLY ( SELECT TOP 1 CodigoQRImagen,(CASE WHEN RegistroFacturacion.CodigoQRImagen IS NOT NULL THEN 1 ELSE 0 END) AS TieneQR " &
            "FROM RegistroFacturacion  Where recibografico.empresa=registrofacturacion.empresa and recibografico.numfactura = RegistroFacturacion.numerofactura AND Recibografico.codabonado=RegistroFacturacion.Cliente and registrofacturacion.seriefactura='ENERGIA' ORDER BY RegistroFacturacion.Codigo DESC ) AS rf "
        ' Restricts the copy to the current company and appends the OR chain of selected invoices.
        Consulta = Consulta & " WHERE ReciboGrafico.empresa= " & Datos.CodigoEmpresa & " " & StrConsultaReport & " "


        'CREAMOS LA TABLA TEMPORAL CON LOS DATOS DE LAS FACTURAS
        cmddatos.CommandText = Consulta
        ' The shared connection is opened only if it is not already open, and the same check comes
        ' before every later command. A CommandTimeout of 0 removes the time limit for this
        ' statement.
        If db.State <> ConnectionState.Open Then db.Open()
        cmddatos.CommandTimeout = 0
        cmddatos.ExecuteNonQuery()

        ' Company data and invoice texts do not depend on the invoice, so they are read once here
        ' and bound as report tables 1 and 2 for every export.
        cmmd2 = New SqlCommand("SELECT * FROM EMPRESA", db)
        da2 = New SqlDataAdapter(cmmd2)
        dt2 = New DataTable
        da2.Fill(dt2)


        cmdreport = New SqlCommand("SELECT * FROM TEXTOFACTURA", db)
        daTexto = New SqlDataAdapter(cmdreport)
        Dim DataTextoFact = New DataTable
        daTexto.Fill(DataTextoFact)


        ' One pass per selected invoice, in SelectedRows order: choose the template and load it if
        ' needed, recreate the view for the invoice, export the PDF, then record the outcome in
        ' FACTURASPDFCLIENTES.
        For R = 0 To gridDatos.SelectedRows.Count - 1

            ' When parametro3modelos is set, the template is chosen from the tariff of the first
            ' selected client only, and every later invoice reuses it. Otherwise the template is
            ' chosen per invoice from AltaTension, the normal/web option and an optional model
            ' letter.
            If parametro3modelos = True Then

                If R = 0 Then
                    Dim TarifaActual As String = ""
                    ' ISNULL yields 2.0A when the tariff has no name. When the client or tariff
                    ' row is missing, ExecuteScalar returns Nothing and Convert.ToString turns
                    ' that into an empty string.
                    Dim cmd3 As New SqlCommand("SELECT ISNULL(NOMBRETARIFA,'2.0A') AS TARIFA FROM ABONADOS A INNER JOIN TARIFAPEAJEs T ON A.EMPRESA=t.EMPRESA AND A.TARIFAPEAJE=T.CODIGO WHERE A.EMPRESA=@EMPRESA AND A.CODABONADO=@ABONADO", db)
                    cmd3.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                    cmd3.Parameters.Add("@ABONADO", SqlDbType.Int).Value = dtDatos.Rows(gridDatos.SelectedRows.Item(R))("Cliente")
                    If db.State <> ConnectionState.Open Then db.Open()
                    TarifaActual = System.Convert.ToString(cmd3.ExecuteScalar)
                    ' Only the first character of the tariff name decides: 2 gives FactML, 3 gives
                    ' FactMLAT and 6 gives FactMLAT6. An empty name or any other first character
                    ' falls back to FactML. For example, a name starting with 3 loads GLB_RPTRUT &
                    ' FactMLAT.rpt.
                    If TarifaActual.Length < 1 Then
                        ReportActual = "FactML"
                    Else
                        Select Case TarifaActual.Substring(0, 1)
                            Case "2"
                                ReportActual = "FactML"
                            Case "3"
                                ReportActual = "FactMLAT"
                            Case "6"
                                ReportActual = "FactMLAT6"
                            Case Else
                                ReportActual = "FactML"
                        End Select
                    End If

                    ' GLB_RPTRUT is prepended as it stands, so it must already end with whatever
                    ' separator the path needs.
                    ReportActual = GLB_RPTRUT & ReportActual & ".rpt"
                End If

                lblProgreso.Refresh()


                ' The template is loaded only when its path differs from the one already loaded.
                ' The previous ReportDocument is closed and disposed first, so only one is held at
                ' a time.
                If ReportActualAnterior <> ReportActual Then
                    lblProgreso.Text = "Cargando Plantilla de Factura " & IIf(CargaActual = 0, "Baja Tension", "Alta Tension") & "..."
                    PanelInformacion.Refresh()
                    ReportActualAnterior = ReportActual
                    If reportADM IsNot Nothing Then
                        reportADM.Close()
                        reportADM.Dispose()
                    End If
                    reportADM = New ReportDocument()
                    reportADM.Load(ReportActual)
                End If

            Else

                ' Any AltaTension value other than the exact text No counts as high voltage.
                If dtDatos.Rows(gridDatos.SelectedRows.Item(R))("AltaTension") = "No" Then
                    CargaActual = 0
                Else
                    CargaActual = 1
                End If

                ' A model letter is used only when VariosTipoReport() returns 1 and the row's
                ' VariosTipoReport value is not empty; A stands for the template without a suffix.
                If VariosTipoReport() = 1 Then
                    If dtDatos.Rows(gridDatos.SelectedRows.Item(R))("VariosTipoReport").ToString <> "" Then
                        ModeloFicheroReport = dtDatos.Rows(gridDatos.SelectedRows.Item(R))("VariosTipoReport")
                    Else
                        ModeloFicheroReport = "A"
                    End If
                Else
                    ModeloFicheroReport = "A"
                End If

                TensionActual = CargaActual
                ModeloActual = ModeloFicheroReport

                ' rbNormal selects the plain templates and otherwise the web variants are used;
                ' each exists in a low and a high voltage version.
                If rbNormal.Checked Then
                    If CargaActual = 0 Then
                        ReportActual = "FactML"
                    Else
                        ReportActual = "FactMLAT"
                    End If
                Else
                    If CargaActual = 0 Then
                        ReportActual = "FactMLweb"
                    Else
                        ReportActual = "FactMLATweb"
                    End If
                End If

                ReportActual = GLB_RPTRUT & ReportActual & ".rpt"

                ' A model letter other than A is inserted before the extension by cutting off the
                ' four characters of .rpt. For example, GLB_RPTRUT & FactMLAT.rpt with model B
                ' becomes GLB_RPTRUT & FactMLATB.rpt.
                If ModeloFicheroReport <> "A" Then
                    ReportActual = ReportActual.Substring(0, ReportActual.Length - 4) & ModeloFicheroReport & ".rpt"
                End If


                lblProgreso.Refresh()

                ' Same reload rule as in the other branch: consecutive invoices that resolve to
                ' the same file reuse the loaded document.
                If ReportActualAnterior <> ReportActual Then
                    lblProgreso.Text = "Cargando Plantilla de Factura " & IIf(CargaActual = 0, "Baja Tension", "Alta Tension") & "..."
                    PanelInformacion.Refresh()
                    ReportActualAnterior = ReportActual
                    If reportADM IsNot Nothing Then
                        reportADM.Close()
                        reportADM.Dispose()
                    End If
                    reportADM = New ReportDocument()
                    reportADM.Load(ReportActual)
                End If


            End If

            ' Shows the position counting from 1, for example Procesando Factura 3 de 10 for the
            ' third of ten selected invoices.
            lblProgreso.Text = "Procesando Factura " & R + 1 & " de " & gridDatos.SelectedRows.Count & " ..."
            lblProgreso.Refresh()

            ' Reset for each invoice, so an error recorded for an earlier invoice does not mark
            ' this one as failed; only error1 sets it to True.
            ErrorActual = False
            ' The conversion to Integer raises an error, which error1 logs, when Factura or
            ' Cliente is not numeric.
            Dim txtFactu As Integer = dtDatos.Rows(gridDatos.SelectedRows.Item(R))("Factura")
            Dim txtCliente As Integer = dtDatos.Rows(gridDatos.SelectedRows.Item(R))("Cliente")
            Dim txtNif As String = dtDatos.Rows(gridDatos.SelectedRows.Item(R))("NIF")


            ' FactuActual and ClienteActual identify the invoice in the log lines that error1
            ' writes.
            FactuActual = Trim(txtFactu)
            ClienteActual = Trim(txtCliente)


            pbr.Value = R + 1
            Label2.Refresh()

            ' CREATE VIEW fails on a name that already exists, and BorrarVista is called with this
            ' name before each creation.
            BorrarVista(VistaDatos)

            ' The view filters the work table to one invoice using the unaliased CodAbonado and
            ' NumFactura, which come from FacturaPeaje. Rows whose FacturaPeaje join found nothing
            ' hold NULL in those columns, so this filter does not select them.
            Consulta = "Select * From " & TablaDatos & " where " & "CodAbonado" & "=" & txtCliente & " and Numfactura=" & txtFactu
            cmddatos.CommandText = "CREATE VIEW " & VistaDatos & " AS " & Consulta & ""


            If db.State <> ConnectionState.Open Then db.Open()
            cmddatos.CommandTimeout = 0
            cmddatos.ExecuteNonQuery()
            Dim Fichpdf As String = AppPath(False) & "\CreacionPDF\PDFTestsinif.exe"

            ' PDFs go into FacturasPDF under the folder that AppPath(False) returns, then into an
            ' Email or Web subfolder depending on filtroEmail; each folder is created when it does
            ' not exist.
            Dim FichFactu As String = AppPath(False) & "\FacturasPDF"
            If Not Directory.Exists(FichFactu) Then
                MkDir(FichFactu)
            End If

            If filtroEmail.Checked = True Then
                FichFactu = AppPath(False) & "\FacturasPDF\Email"
            Else
                FichFactu = AppPath(False) & "\FacturasPDF\Web"
            End If

            If Not Directory.Exists(FichFactu) Then
                MkDir(FichFactu)
            End If


            ' The file name is the NIF or the client code, then an underscore and the invoice
            ' number. Client 7 with invoice 100 in the Web folder gives FacturasPDF\Web\7_100.pdf.
            If NombreNIF = True Then
                Fichero = FichFactu & "\" & txtNif & "_" & txtFactu & ".pdf"
            Else
                Fichero = FichFactu & "\" & txtCliente & "_" & txtFactu & ".pdf"
            End If

            ' Any existing file with the same name is deleted first, so a rerun replaces the
            ' earlier PDF.
            If Dir(Fichero) <> "" Then Kill(Fichero)

            ' Reads the single invoice through the view. dtConsulta can hold several rows when the
            ' invoice has several FacturaPeajeLineas lines.
            Dim cmdConsulta As New SqlCommand("SELECT * FROM " & VistaDatos, db)
            Dim daConsulta As New SqlDataAdapter(cmdConsulta)
            Dim dtConsulta As New DataTable
            daConsulta.Fill(dtConsulta)

            'disparamos el reporte, comando, parametros, informe,print
            reportADM.Database.Tables(0).SetDataSource(dtConsulta)
            ' Report tables are bound by position: 0 is the invoice data bound just above, 1 the
            ' EMPRESA rows and 2 the TEXTOFACTURA rows. These positions must match the tables each
            ' template declares.
            reportADM.Database.Tables(1).SetDataSource(dt2)
            reportADM.Database.Tables(2).SetDataSource(DataTextoFact)

            ' Before each export, the CON formula is set to the Crystal string literal S or N from
            ' optCon and TIPO is cleared, because one document is reused across invoices.
            If optCon.Checked Then
                reportADM.DataDefinition.FormulaFields.Item("CON").Text = "'S'"
            Else
                reportADM.DataDefinition.FormulaFields.Item("CON").Text = "'N'"
            End If

            reportADM.DataDefinition.FormulaFields.Item("TIPO").Text = ""

            ' Writes the PDF. If the export throws, error1 sets ErrorActual and execution resumes
            ' at the check below, which then clears the record instead of storing the path.
            reportADM.ExportToDisk(ExportFormatType.PortableDocFormat, Fichero)

            ' On success the record gets the file path, the current time and the user code. The
            ' update matches on company and invoice number only and changes nothing when no
            ' FACTURASPDFCLIENTES row exists for them.
            If ErrorActual = False Then


                Dim CmdUPDATEFAC As SqlCommand
                CmdUPDATEFAC = New SqlCommand("UPDATE FACTURASPDFCLIENTES SET NOMBREPDF=@NOM,FECHAGENERADO=@FECHAGEN, GESTORGENERADO=@GESTORGEN WHERE EMPRESA=@EMPRESA AND FACTURA=@FAC ", db)
                CmdUPDATEFAC.Parameters.Add("@FECHAGEN", SqlDbType.DateTime).Value = Now
                CmdUPDATEFAC.Parameters.Add("@GESTORGEN", SqlDbType.Int).Value = CodigoUsuario
                CmdUPDATEFAC.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                CmdUPDATEFAC.Parameters.Add("@FAC", SqlDbType.Int).Value = txtFactu
                CmdUPDATEFAC.Parameters.Add("@NOM", SqlDbType.NVarChar).Value = Fichero
                If db.State <> ConnectionState.Open Then db.Open()
                CmdUPDATEFAC.ExecuteNonQuery()


            Else
                ' On failure the file name, date and user of the same row are set to NULL, so the
                ' record no longer points at a PDF.
                Dim CmdUPDATEFAC As SqlCommand
                CmdUPDATEFAC = New SqlCommand("UPDATE FACTURASPDFCLIENTES SET NOMBREPDF=@NOM,FECHAGENERADO=@FECHAGEN, GESTORGENERADO=@GESTORGEN WHERE EMPRESA=@EMPRESA AND FACTURA=@FAC ", db)
                CmdUPDATEFAC.Parameters.Add("@FECHAGEN", SqlDbType.DateTime).Value = DBNull.Value
                CmdUPDATEFAC.Parameters.Add("@GESTORGEN", SqlDbType.Int).Value = DBNull.Value
                CmdUPDATEFAC.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                CmdUPDATEFAC.Parameters.Add("@FAC", SqlDbType.Int).Value = txtFactu
                CmdUPDATEFAC.Parameters.Add("@NOM", SqlDbType.NVarChar).Value = DBNull.Value
                If db.State <> ConnectionState.Open Then db.Open()
                CmdUPDATEFAC.ExecuteNonQuery()
            End If
            ' Drops the references to this invoice's command, adapter and table and forces a
            ' garbage collection before the next invoice.
            cmdConsulta = Nothing
            daConsulta = Nothing
            dtConsulta = Nothing
            GC.Collect()

        Next

        ' After the last invoice, releases the shared tables and the last loaded template.
        cmmd2 = Nothing
        da2 = Nothing
        dt2 = Nothing
        cmdreport = Nothing
        daTexto = Nothing
        DataTextoFact = Nothing

        reportADM.Dispose()
        reportADM.Close()
        GC.Collect()
        reportADM = Nothing

        ' The view and work-table names are passed to BorrarVista and BorrarTabla again, as they
        ' were before each was created.
        BorrarVista(VistaDatos)
        BorrarTabla(TablaDatos)


        ' The log is written only when at least one error was trapped. A StreamWriter opened on a
        ' path overwrites any previous log, so the file holds only this run's errors, one line per
        ' error with client and invoice. It is then opened with the program associated with the
        ' file.
        If ErrorGeneral = True Then
            Dim FicheroLog As New StreamWriter(AppPath(True) & "logExportacionPDF.txt")

            FicheroLog.WriteLine(CadenaError)


            FicheroLog.Flush()
            FicheroLog.Close()
            MessageBox.Show("Se produjo algún error durante el proceso, puede consultar el log en: " & AppPath(True) & "logExportacionPDF.txt" & "", "Welnerio")
            System.Diagnostics.Process.Start(AppPath(True) & "logExportacionPDF.txt")

        Else
            ' Reached only when no error was trapped anywhere in the run.
            MessageBox.Show("Proceso Terminado Correctamente", "Welnerio")

        End If


        ' Runs on both outcomes: hides the progress panel and then calls MostrarDatos.
        PanelInformacion.Visible = False
        MostrarDatos()

        Exit Sub
' Reached on any runtime error in this method. It marks both the batch and the current invoice as
' failed and appends a line with Cliente, Factura and the error text. Resume Next then returns to
' the statement after the one that failed.
error1:
        ErrorGeneral = True
        ErrorActual = True
        CadenaError = CadenaError & "Cliente: " & ClienteActual & ", Factura:" & FactuActual & ". " & Err.Description & vbCrLf
        Resume Next
    End Sub

End Class
