' Generates PDF invoices for the invoices selected in gridDatos and records each generated file in
' FACTURASPDFCLIENTES. ConvertirPDF first copies the selected invoices' data into a work table
' named after the company and user, using SELECT INTO over ReciboGrafico, FacturaPeaje and many
' lookup tables. It then walks that table row by row. For each row it picks and loads a report
' template, recreates a per-user view that narrows the work table to one client and invoice, and
' binds that view plus the EMPRESA and TEXTOFACTURA tables to the report. It then exports the
' report to a folder under FacturasPDF. Errors do not stop the batch: one handler logs them, flags
' the current invoice and resumes, and at the end the view and work table are dropped and any log
' is shown.
Imports System.IO
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared


Partial Public Class frmControlFactuWeb
    Inherits System.Windows.Forms.Form

    Private Sub ConvertirPDF()
        ' Every runtime error anywhere in this method jumps to L5, which logs it and resumes at
        ' the statement after the one that failed. The method therefore keeps going through later
        ' statements and later invoices instead of leaving, so code below cannot rely on an
        ' earlier step having succeeded.
        On Error GoTo L5
        Dim resp As Integer
        Dim HayError As Boolean
        Dim DetErrores As String
        Dim rutaDestino As String
        Dim rutatemp As String
        Dim TipoReport As String
        Dim NumFactura As Integer
        Dim Sentencia As String
        Dim Cliente As Integer
        Dim NIF As String
        Dim fichero As String


        ' With no selected rows there is nothing to filter on, so the method leaves before it
        ' touches the work table, the view or the progress panel.
        If gridDatos.SelectedRows.Count = 0 Then
            MessageBox.Show("No tiene seleccionada ninguna Factura", "Welnerio")
            Exit Sub
        End If

        ' DetErrores collects one line per error from the L5 handler, and HayError decides at the
        ' end whether that text is written to the log file.
        DetErrores = ""
        HayError = False

        ' MessageBox.Show returns a DialogResult, stored here as its integer value and compared
        ' with Yes below; any other answer, including closing the box, ends the method.
        resp = MessageBox.Show("¿Desea generar los PDF de las Facturas Seleccionadas?", "Welnerio", MessageBoxButtons.YesNo)


        If resp <> Windows.Forms.DialogResult.Yes Then Exit Sub

        ' This is only a starting template name; both branches of the loop replace it with a full
        ' path before the first template is loaded.
        TipoReport = "FactML"
        pbr.Value = 0
        ' The bar is first scaled to the number of selected grid rows and rescaled to the copied
        ' rows once they are read, and pbr.Value is set to I + 1 inside the loop.
        pbr.Maximum = gridDatos.SelectedRows.Count
        ' The whole batch runs on the form's thread, so the panel and its labels are repainted
        ' only through the explicit Refresh calls made here and inside the loop.
        PanelInformacion.Visible = True
        PanelInformacion.BringToFront()
        PanelInformacion.Refresh()

        ' One command on the shared connection is reused, first for the SELECT INTO that builds
        ' the work table and then for each CREATE VIEW statement.
        Dim SDTM As New SqlClient.SqlCommand
        SDTM.Connection = Datos.db

        ' AMTipo is 0 for low voltage and 1 for high voltage, and DIAT holds the template suffix,
        ' where "A" means no suffix; FFTipo and DIATP receive copies of these inside the loop.
        Dim FFTipo As Integer = -1
        Dim AMTipo As Integer = 0
        Dim DIATP As String = "Z"
        Dim DIAT As String = "Y"

        ' RptAbono holds the template currently loaded and RPTAnterior holds its path; because
        ' RPTAnterior starts empty, the first row always loads a template.
        Dim RptAbono As ReportDocument = Nothing
        Dim RPTNUevo As String
        Dim RPTAnterior As String = ""

        ' The work table name joins the trimmed company and user codes, so company 3 and user 12
        ' give TmpControlFactuWeb312 and different users do not share it. The table is dropped
        ' first because SELECT INTO fails when the target table already exists.
        RPTNUevo = "TmpControlFactuWeb" & Datos.CodigoEmpresa.Trim & Datos.CodigoUsuario.Trim
        Datos.BorrarTabla(RPTNUevo)
        ' The view name is built from the same codes, so each company and user pair also has a
        ' single view of its own.
        Dim VistaUsuario As String = "consultarecibográfico" & Datos.CodigoEmpresa.Trim & Datos.CodigoUsuario.Trim

        Dim Condi As String = ""

        ' One OR term is built per selected row, pairing an invoice number with its client from
        ' the values in dtDatos. Two rows with invoice 10 of client 5 and invoice 11 of client 7
        ' give " and ((ReciboGrafico.NumFactura=10 and ReciboGrafico.CodAbonado=5) or
        ' (ReciboGrafico.NumFactura=11 and ReciboGrafico.CodAbonado=7))" once the closing
        ' parenthesis is added after the loop.
        For I As Integer = 0 To gridDatos.SelectedRows.Count - 1
            ' The first term opens an extra outer parenthesis that groups all the OR terms, so the
            ' leading "and" applies to the whole group rather than to the first pair only.
            If I = 0 Then
                Condi = " and ((ReciboGrafico.NumFactura=" & dtDatos.Rows(gridDatos.SelectedRows(I))("Factura") & " and ReciboGrafico.CodAbonado=" & dtDatos.Rows(gridDatos.SelectedRows(I))("Cliente") & ")"
            Else
                Condi = Condi & " or (ReciboGrafico.NumFactura=" & dtDatos.Rows(gridDatos.SelectedRows(I))("Factura") & " and ReciboGrafico.CodAbonado=" & dtDatos.Rows(gridDatos.SelectedRows(I))("Cliente") & ")"
            End If
        Next
        ' This closes the outer group opened by the first term; the selection count check above
        ' guarantees that the term exists.
        Condi = Condi & ")"

        ' The SELECT list is built in pieces. Columns present in more than one joined table, such
        ' as the client code, invoice number, base and VAT of ReciboGrafico, get aliases like
        ' CodAbonadoGrafico and NumFacturaGrafico, because SELECT INTO needs every column name in
        ' the new table to be distinct. Every column listed becomes a work-table column and so a
        ' field the templates can read.
        Sentencia = "SELECT ReciboGrafico.Empresa, ReciboGrafico.CodAbonado as CodAbonadoGrafico, ReciboGrafico.AñoLectura, ReciboGrafico.bimLectura, ReciboGrafico.NombreAbonado, ReciboGrafico.Nombre2Abonado, ReciboGrafico.CodPostal1, ReciboGrafico.CodPostal2, ReciboGrafico.NumFactura as NumFacturaGrafico, ReciboGrafico.Fecha, ReciboGrafico.Poliza, ReciboGrafico.cnae, ReciboGrafico.periodo, ReciboGrafico.Nif, ReciboGrafico.Nombrecalle, ReciboGrafico.numdomicilio, ReciboGrafico.extnumerodomici1, ReciboGrafico.[texto-ciudad], ReciboGrafico.[texto-ciudad1], ReciboGrafico.nombretarifa, ReciboGrafico.boe, ReciboGrafico.pckw_ab, ReciboGrafico.pckwnoc, ReciboGrafico.textopotencia1, ReciboGrafico.textopotencia2, ReciboGrafico.modo, ReciboGrafico.textodisriminador, ReciboGrafico.textoaltabaja, ReciboGrafico.numaltabaja, ReciboGrafico.fechalectura,ReciboGrafico.FechaLecturaAnt,ReciboGrafico.CodigoBarras,ReciboGrafico.R,ReciboGrafico.contadoractiva, ReciboGrafico.contadorreactiva, ReciboGrafico.textolibre, ReciboGrafico.potenciafacturar, ReciboGrafico.diasfacturar1, ReciboGrafico.ptspotencia, ReciboGrafico.impuesto, ReciboGrafico.simpuesto, ReciboGrafico.coeficiente, ReciboGrafico.totalimpuesto, ReciboGrafico.talqreac, ReciboGrafico.baseimponible as BaseImponibleGrafico, ReciboGrafico.iva as IvaGrafico, ReciboGrafico.importeiva, ReciboGrafico.importe, ReciboGrafico.pormorato, ReciboGrafico.porcarbon, ReciboGrafico.[ban2-nom], ReciboGrafico.dirpago1, ReciboGrafico.dirpago2, ReciboGrafico.numcuenta, ReciboGrafico.plazo1, ReciboGrafico.plazo2, ReciboGrafico.CUPS, Abonados.Corte as Idioma, Abonados.acfactura, "
        Sentencia = Sentencia & " FacturaPeaje.Año, FacturaPeaje.mes, FacturaPeaje.CodAbonado, FacturaPeaje.NumFactura, FacturaPeaje.ConsumoP1, FacturaPeaje.ConsumoP2, "
        Sentencia = Sentencia & " FacturaPeaje.ConsumoP3, FacturaPeaje.ConsumoP4, FacturaPeaje.ConsumoP5, FacturaPeaje.ConsumoP6, FacturaPeaje.TotConsumoP1, FacturaPeaje.TotConsumoP2, FacturaPeaje.TotConsumoP3, "
        Sentencia = Sentencia & " FacturaPeaje.TotConsumoP4, FacturaPeaje.TotConsumoP5, FacturaPeaje.TotConsumoP6, FacturaPeaje.LecturaMaxP1, FacturaPeaje.LecturaMaxP2, FacturaPeaje.LecturaMaxP3, FacturaPeaje.LecturaMaxP4, "
        Sentencia = Sentencia & " FacturaPeaje.LecturaMaxP5, FacturaPeaje.LecturaMaxP6, FacturaPeaje.PotContP1, "
        Sentencia = Sentencia & " FacturaPeaje.PotContP2, FacturaPeaje.PotContP3, FacturaPeaje.PotContP4, FacturaPeaje.PotContP5, "
        Sentencia = Sentencia & " FacturaPeaje.PotContP6, FacturaPeaje.TextoPotP1, FacturaPeaje.TextoPotP2, FacturaPeaje.TextoPotP3, FacturaPeaje.TextoPotP4, FacturaPeaje.TextoPotP5, FacturaPeaje.TextoPotP6, "
        Sentencia = Sentencia & " FacturaPeaje.ImportePotP1, FacturaPeaje.ImportePotP2, FacturaPeaje.ImportePotP3, FacturaPeaje.ImportePotP4, FacturaPeaje.ImportePotP5, "
        Sentencia = Sentencia & " FacturaPeaje.ImportePotP6 , FacturaPeaje.TextoEnerP1, FacturaPeaje.TextoEnerP2, FacturaPeaje.TextoEnerP3, FacturaPeaje.TextoEnerP4, FacturaPeaje.TextoEnerP5, "
        Sentencia = Sentencia & " FacturaPeaje.TextoEnerP6, FacturaPeaje.ImporteEnerP1, FacturaPeaje.ImporteEnerP2, FacturaPeaje.ImporteEnerP3, FacturaPeaje.ImporteEnerP4, FacturaPeaje.ImporteEnerP5, "
        Sentencia = Sentencia & " FacturaPeaje.ImporteEnerP6, FacturaPeaje.TextP1, FacturaPeaje.TextP2, FacturaPeaje.TextP3, FacturaPeaje.TextP4, FacturaPeaje.TextP5, FacturaPeaje.TextP6, FacturaPeaje.TextoMaxP1, "
        Sentencia = Sentencia & " FacturaPeaje.TextoMaxP2, FacturaPeaje.TextoMaxP3, FacturaPeaje.TextoMaxP4, FacturaPeaje.TextoMaxP5, FacturaPeaje.TextoMaxP6, FacturaPeaje.ImporteMaxP1, FacturaPeaje.ImporteMaxP2, "
        Sentencia = Sentencia & " FacturaPeaje.ImporteMaxP3, FacturaPeaje.ImporteMaxP4, FacturaPeaje.ImporteMaxP5, FacturaPeaje.ImporteMaxP6, FacturaPeaje.[Tension Suministro], FacturaPeaje.NivelTension, FacturaPeaje.TransPropio, "
        Sentencia = Sentencia & " FacturaPeaje.PotTrans, FacturaPeaje.CantRecP1, FacturaPeaje.CantRecP2, FacturaPeaje.CantRecP3, FacturaPeaje.CantRecP4, FacturaPeaje.CantRecP5, FacturaPeaje.CantRecP6 , FacturaPeaje.PerdidasP1, "
        Sentencia = Sentencia & " FacturaPeaje.PerdidasP2, FacturaPeaje.PerdidasP3, FacturaPeaje.PerdidasP4, FacturaPeaje.PerdidasP5, FacturaPeaje.PerdidasP6, FacturaPeaje.TipoPeriodo, FacturaPeaje.AM, "
        Sentencia = Sentencia & " FacturaPeaje.BaseImponible , FacturaPeaje.Iva, FacturaPeaje.CuotaIva, FacturaPeaje.Total, FacturaPeaje.EmpCualificadoPeaje, FacturaPeaje.CliCualificadoPeaje, FacturaPeaje.TextoReacP1, FacturaPeaje.TextoReacP2, "
        Sentencia = Sentencia & " FacturaPeaje.TextoReacP3 , FacturaPeaje.TextoReacP4, FacturaPeaje.TextoReacP5, FacturaPeaje.TextoReacP6, FacturaPeaje.ImporteReacP1, FacturaPeaje.ImporteReacP2, FacturaPeaje.ImporteReacP3, FacturaPeaje.ImporteReacP4, "
        Sentencia = Sentencia & " FacturaPeaje.ImporteReacP5 , FacturaPeaje.ImporteReacP6, FacturaPeaje.CuotaIE, "
        Sentencia = Sentencia & " FacturaPeaje.DtoPotencia, FacturaPeaje.DifTarifaAcceso, "
        Sentencia = Sentencia & " FacturaPeaje.LecturaP1Ant, FacturaPeaje.LecturaP2Ant, FacturaPeaje.LecturaP3Ant, FacturaPeaje.LecturaP4Ant, FacturaPeaje.LecturaP5Ant, FacturaPeaje.LecturaP6Ant, FacturaPeaje.LecturaP1Act, FacturaPeaje.LecturaP2Act, FacturaPeaje.LecturaP3Act, FacturaPeaje.LecturaP4Act, FacturaPeaje.LecturaP5Act, FacturaPeaje.LecturaP6Act, FacturaPeaje.LecturaReacP1Ant, FacturaPeaje.LecturaReacP2Ant, FacturaPeaje.LecturaReacP3Ant, FacturaPeaje.LecturaReacP4Ant, FacturaPeaje.LecturaReacP5Ant, FacturaPeaje.LecturaReacP6Ant, FacturaPeaje.LecturaReacP1Act, FacturaPeaje.LecturaReacP2Act, FacturaPeaje.LecturaReacP3Act, FacturaPeaje.LecturaReacP4Act, FacturaPeaje.LecturaReacP5Act, FacturaPeaje.LecturaReacP6Act, "
        ' The isnull calls around each address part stop one null part from turning the whole
        ' joined address into null, since adding null to a string in SQL Server yields null under
        ' the default setting. Ndomicilio1 and Ndomicilio2 are the two assembled address lines.
        Sentencia = Sentencia & " FacturaPeaje.ConsumoReacP1, FacturaPeaje.ConsumoReacP2, FacturaPeaje.ConsumoReacP3, FacturaPeaje.ConsumoReacP4, FacturaPeaje.ConsumoReacP5, FacturaPeaje.ConsumoReacP6, FacturaPeaje.TotConsumoReacP1, FacturaPeaje.TotConsumoReacP2, FacturaPeaje.TotConsumoReacP3, FacturaPeaje.TotConsumoReacP4, FacturaPeaje.TotConsumoReacP5, FacturaPeaje.TotConsumoReacP6, isnull(ReciboGrafico.nombreCalle,'') + '  ' + isnull(ReciboGrafico.NumDomicilio,'') + ' ' + isnull(ReciboGrafico.extnumerodomici1,'') + ' ' + isnull(ReciboGrafico.AmpExtension1,'')  AS Ndomicilio1, isnull(ReciboGrafico.Domicilio2,'') + '  ' + isnull(ReciboGrafico.Num2Domicilio,'') + ' ' + isnull(ReciboGrafico.extnumerodomici2,'') + ' ' + isnull(ReciboGrafico.AmpExtension2,'') AS Ndomicilio2,Abonados.ReferenciaCatastral, "
        Sentencia = Sentencia & " FacturaPeaje.ActExtraP1,FacturaPeaje.ActExtraP2,FacturaPeaje.ActExtraP3,FacturaPeaje.ActExtraP4,FacturaPeaje.ActExtraP5,FacturaPeaje.ActExtraP6,FacturaPeaje.ReacExtraP1,FacturaPeaje.ReacExtraP2,FacturaPeaje.ReacExtraP3,FacturaPeaje.ReacExtraP4,FacturaPeaje.ReacExtraP5,FacturaPeaje.ReacExtraP6,FacturaPeaje.ExtraTotalActiva,FacturaPeaje.ExtraTotalReactiva,FacturaPeaje.TextoExtraActiva,FacturaPeaje.TextoExtraReactiva, "
        ' TextoExtra2 and ImporteExtra carry no table prefix, so each name must exist in only one
        ' of the joined tables or the statement fails as ambiguous.
        Sentencia = Sentencia & " ReciboGrafico.Mes1, ReciboGrafico.Mes2, ReciboGrafico.Mes3, ReciboGrafico.Mes4, ReciboGrafico.Mes5, ReciboGrafico.Mes6, ReciboGrafico.An1, ReciboGrafico.An2, ReciboGrafico.An3, ReciboGrafico.An4, ReciboGrafico.An5, ReciboGrafico.An6, ReciboGrafico.Con1, ReciboGrafico.Con2, ReciboGrafico.Con3, ReciboGrafico.Con4, ReciboGrafico.Con5, ReciboGrafico.Con6, ReciboGrafico.SeñalAnterior, ReciboGrafico.SeñalActual, ReciboGrafico.NIFEmisora, ReciboGrafico.Sufijo, ReciboGrafico.Referencia, ReciboGrafico.Identi, ReciboGrafico.[Energia-Cal], [ORDEN LIBRETAS].numlibreta, [ORDEN LIBRETAS].numorden, ReciboGrafico.[e-dia], Abonados.OrdenFacturacion, ReciboGrafico.ConceptoAdicional, ReciboGrafico.ImporteAdicional, TextoExtra2, ImporteExtra, "
        Sentencia = Sentencia & " FacturaPeaje.TextoDtoPotP1,FacturaPeaje.TextoDtoPotP2,FacturaPeaje.TextoDtoPotP3,FacturaPeaje.TextoDtoPotP4,FacturaPeaje.TextoDtoPotP5,FacturaPeaje.TextoDtoPotP6,FacturaPeaje.ImporteDtoPotP1,FacturaPeaje.ImporteDtoPotP2,FacturaPeaje.ImporteDtoPotP3,FacturaPeaje.ImporteDtoPotP4,FacturaPeaje.ImporteDtoPotP5,FacturaPeaje.ImporteDtoPotP6, FacturaPeaje.TextoDtoEnerP1,FacturaPeaje.TextoDtoEnerP2,FacturaPeaje.TextoDtoEnerP3,FacturaPeaje.TextoDtoEnerP4,FacturaPeaje.TextoDtoEnerP5,FacturaPeaje.TextoDtoEnerP6,FacturaPeaje.ImporteDtoEnerP1,FacturaPeaje.ImporteDtoEnerP2,FacturaPeaje.ImporteDtoEnerP3,FacturaPeaje.ImporteDtoEnerP4,FacturaPeaje.ImporteDtoEnerP5,FacturaPeaje.ImporteDtoEnerP6,Abonados.FechaAltaComer,Abonados.VencimientoContrato, "
        ' Abonados and ReciboGrafico both hold name and identity document columns, and the Abo_
        ' aliases keep each one distinct in the work table.
        Sentencia = Sentencia & " FacturaPeajeLineas.Linea,FacturaPeajeLineas.codigobiblioteca, FacturaPeajeLineas.Descripcion, FacturaPeajeLineas.Cantidad, FacturaPeajeLineas.PrecioUnitario, FacturaPeajeLineas.Importe as ImporteLinea,RecibosCaja.situacion_efecto " & " ,ReciboGrafico.Base1,ReciboGrafico.Base2,ReciboGrafico.Iva1,ReciboGrafico.Iva2,ReciboGrafico.Cuota1,ReciboGrafico.Cuota2,ReciboGrafico.Mes7,ReciboGrafico.Mes8,ReciboGrafico.Mes9,ReciboGrafico.Mes10,ReciboGrafico.Mes11,ReciboGrafico.Mes12,ReciboGrafico.An7,ReciboGrafico.An8,ReciboGrafico.An9,ReciboGrafico.An10,ReciboGrafico.An11,ReciboGrafico.An12,ReciboGrafico.Con7,ReciboGrafico.Con8,ReciboGrafico.Con9,ReciboGrafico.Con10,ReciboGrafico.Con11,ReciboGrafico.Con12,Abonados.NombreAbonado as Abo_NombreAbonado,Abonados.NombreTitular as Abo_NombreTitular,ReciboGrafico.NombreFactu as Abo_NombreFactu,Abonados.NombreEnvio as Abo_NombreEnvio,Abonados.NombrePagador as Abo_NombrePagador,Abonados.nif as Abo_Nif,ReciboGrafico.DNIFactu as Abo_DNIFactu,Abonados.DNIEnvio as Abo_DNIEnvio,Abonados.DNIPagador as Abo_DniPagador,EmpresasDistribuidoras.TelefonoAverias,ReciboGrafico.BOE2012Texto42011,ReciboGrafico.BOE2012Texto12012,ReciboGrafico.BOE2012TextoTotal,ReciboGrafico.BOE2012Consumo42011, "
        Sentencia = Sentencia & "ReciboGrafico.BOE2012Consumo12012,ReciboGrafico.BOE2012ConsumoTotal,ReciboGrafico.BOE2012Importe42011,ReciboGrafico.BOE2012Importe12012,ReciboGrafico.BOE2012ImporteTotal" & "   " & ",ReciboGrafico.BOE2012TextoAbril,ReciboGrafico.BOE2012ConsumoAbril,ReciboGrafico.BOE2012ImporteAbril, FacturaPeaje.TextoEnerAccesoP1, FacturaPeaje.TextoEnerAccesoP2, FacturaPeaje.TextoEnerAccesoP3, FacturaPeaje.TextoEnerAccesoP4, FacturaPeaje.TextoEnerAccesoP5, FacturaPeaje.TextoEnerAccesoP6, FacturaPeaje.ImporteEnerAccesoP1, FacturaPeaje.ImporteEnerAccesoP2, FacturaPeaje.ImporteEnerAccesoP3, FacturaPeaje.ImporteEnerAccesoP4, FacturaPeaje.ImporteEnerAccesoP5, FacturaPeaje.ImporteEnerAccesoP6, FacturaPeaje.PrecioEnerAccesoP1, FacturaPeaje.PrecioEnerAccesoP2, FacturaPeaje.PrecioEnerAccesoP3, FacturaPeaje.PrecioEnerAccesoP4, FacturaPeaje.PrecioEnerAccesoP5, FacturaPeaje.PrecioEnerAccesoP6, "
        Sentencia = Sentencia & " FacturaPeaje.PrecioPotP1, FacturaPeaje.PrecioPotP2, FacturaPeaje.PrecioPotP3, FacturaPeaje.PrecioPotP4, FacturaPeaje.PrecioPotP5, FacturaPeaje.PrecioPotP6, FacturaPeaje.PrecioEnerP1, FacturaPeaje.PrecioEnerP2, FacturaPeaje.PrecioEnerP3, FacturaPeaje.PrecioEnerP4, FacturaPeaje.PrecioEnerP5, FacturaPeaje.PrecioEnerP6, "
        Sentencia = Sentencia & " FacturaPeaje.PotFactP1, FacturaPeaje.PotFactP2, FacturaPeaje.PotFactP3, FacturaPeaje.PotFactP4, FacturaPeaje.PotFactP5, FacturaPeaje.PotFactP6, ReciboGrafico.FechaVencimiento, ReciboGrafico.TextoNoche, FacturaPeaje.TextoPotAccesoP1,FacturaPeaje.TextoPotAccesoP2,FacturaPeaje.TextoPotAccesoP3,FacturaPeaje.TextoPotAccesoP4,FacturaPeaje.TextoPotAccesoP5,FacturaPeaje.TextoPotAccesoP6,FacturaPeaje.ImportePotAccesoP1,FacturaPeaje.ImportePotAccesoP2,FacturaPeaje.ImportePotAccesoP3, " & " FacturaPeaje.ImportePotAccesoP4, FacturaPeaje.ImportePotAccesoP5, FacturaPeaje.ImportePotAccesoP6, FacturaPeaje.PrecioPotAccesoP1, FacturaPeaje.PrecioPotAccesoP2, FacturaPeaje.PrecioPotAccesoP3, FacturaPeaje.PrecioPotAccesoP4, FacturaPeaje.PrecioPotAccesoP5, FacturaPeaje.PrecioPotAccesoP6, " & " EmpresasDistribuidoras.TelefonoSeguridad ,ReciboGrafico.NombreTitular, ReciboGrafico.DireccionTitular as DireccionCompletaTitular, ReciboGrafico.CodPostalTitular, ReciboGrafico.CiudadTitular, ReciboGrafico.TextoBOEATR, "
        ' Orden1, Orden2 and Orden3 are constant columns (zero, an empty nvarchar(100) and zero),
        ' so the work table gets those columns with fixed types and no data from any table.
        ' DomicilioFactu joins the billing street, number and extension, leaving the number out
        ' when NumeroFactu is zero or null.
        Sentencia = Sentencia & " Abonados.Observaciones,Abonados.Dictamen,ReciboGrafico.AnulaaFra,ReciboGrafico.AnuladaPorFra,Abonados.ReferenciaExt1," & "Tablafpago.[fpa-text] as TextoFPago, " & " ReciboGrafico.Mes13,ReciboGrafico.Mes14,ReciboGrafico.An13,ReciboGrafico.An14,ReciboGrafico.Con13,ReciboGrafico.Con14,ReciboGrafico.TipoFacturaBOE,ReciboGrafico.Telegestion,ReciboGrafico.FechaCargo,ReciboGrafico.NombreTarifaPeaje, " & " ReciboGrafico.CodigoTarifaPeaje,ReciboGrafico.TextoPotPrecio1,ReciboGrafico.TextoPotPrecio2,ReciboGrafico.ImportePotPrecio1,ReciboGrafico.ImportePotPrecio2,EmpresasDistribuidoras.Nombre as NombreEmpresaDistribuidora,ReciboGrafico.TextoPeajePotPrecio1,ReciboGrafico.TextoPeajePotPrecio2,ReciboGrafico.ImportePeajePotPrecio1,ReciboGrafico.ImportePeajePotPrecio2,FacturaPeaje.ConsumoElevadoP1,FacturaPeaje.ConsumoElevadoP2,FacturaPeaje.ConsumoElevadoP3,FacturaPeaje.ConsumoElevadoP4,FacturaPeaje.ConsumoElevadoP5,FacturaPeaje.ConsumoElevadoP6,FacturaPeaje.TextoEnergiaConstanteP1,FacturaPeaje.TextoEnergiaConstanteP2,FacturaPeaje.TextoEnergiaConstanteP3,FacturaPeaje.TextoEnergiaConstanteP4,FacturaPeaje.TextoEnergiaConstanteP5,FacturaPeaje.TextoEnergiaConstanteP6,FacturaPeaje.ImporteEnergiaConstanteP1,FacturaPeaje.ImporteEnergiaConstanteP2,FacturaPeaje.ImporteEnergiaConstanteP3,FacturaPeaje.ImporteEnergiaConstanteP4,FacturaPeaje.ImporteEnergiaConstanteP5,FacturaPeaje.ImporteEnergiaConstanteP6, " & " FacturaPeaje.IndexadoGrupo, FacturaPeaje.IndexadoTexto, FacturaPeaje.IndexadoImporte,FacturaPeaje.ImporteEnergiaRenovacionP1,FacturaPeaje.ImporteEnergiaRenovacionP2,FacturaPeaje.ImporteEnergiaRenovacionP3,FacturaPeaje.ImporteEnergiaRenovacionP4,FacturaPeaje.ImporteEnergiaRenovacionP5,FacturaPeaje.ImporteEnergiaRenovacionP6,FacturaPeaje.ImportePotenciaRenovacionP1,FacturaPeaje.ImportePotenciaRenovacionP2,FacturaPeaje.ImportePotenciaRenovacionP3,FacturaPeaje.ImportePotenciaRenovacionP4,FacturaPeaje.ImportePotenciaRenovacionP5,FacturaPeaje.ImportePotenciaRenovacionP6, " & " EmpresasDistribuidoras.Propia,ReclamacionesFacturasTextos.Conserjeria,ReclamacionesFacturasTextos.Comunidad,ReclamacionesFacturasTextos.Telefono,ReclamacionesFacturasTextos.PaginaWeb,ReclamacionesFacturasTextos.EntidadAlternativa,ReclamacionesFacturasTextos.TelefonoEA, " & " ReciboGrafico.CargoIndexadoPotencia,ReciboGrafico.CargoIndexadoEnergia,ReciboGrafico.PrecioIndexadoP1,ReciboGrafico.PrecioIndexadoP2,ReciboGrafico.PrecioIndexadoP3, " & " " & " 0  as Orden1,convert(nvarchar(100),'') as Orden2,0  as Orden3,FacturaElectronicatextos.OficinaContable,FacturaElectronicatextos.OficinaContableAbreviado,FacturaElectronicatextos.OrganosGestor,FacturaElectronicatextos.OrganosGestorAbreviado,FacturaElectronicatextos.UnidadTramitadora,FacturaElectronicatextos.UnidadTramitadoraAbreviado, " & "Abonados.TalqReac as CodAlquiler, TablaIvaEmp.TipoIva,EmpresasDistribuidoras.WebCCH, ReciboGrafico.PrecioAlquilerDia, isnull(DOMICILIOSFactu.nombreCalle,'') + '  ' + (case convert(nvarchar(10),isnull(ABONADOS.NumeroFactu,'')) when 0 then '' else convert(nvarchar(10),isnull(ABONADOS.NumeroFactu,'')) End) + ' ' +  isnull(ABONADOS.ExtensionFactu,'') as DomicilioFactu,Abonados.CodPostalFactu,CiudadesFactu.[texto-ciudad] as CiudadFactu,Abonados.NombreFactu, EmpresasDistribuidoras.WebCCH as WebAccesoTG, " & "   ReciboGrafico.ImporteFamilia1, ReciboGrafico.ImporteFamilia2, ReciboGrafico.ImporteFamilia3, ReciboGrafico.ImporteFamilia4, ReciboGrafico.ImporteFamilia5, ReciboGrafico.ImporteFamilia6, ReciboGrafico.ImporteFamilia7, ReciboGrafico.ImporteFamilia8, ReciboGrafico.ImporteFamilia9, ReciboGrafico.ImporteFamilia10, ReciboGrafico.ImporteFamilia11, ReciboGrafico.ImporteFamilia12, ReciboGrafico.ImporteFamilia99, " & " ReciboGrafico.kWhContratados,ReciboGrafico.kWhConsumidosTotales,ReciboGrafico.SaldokWh,ReciboGrafico.BOE2013TextoPeriodoRegula,ReciboGrafico.BOE2013TextoParametrosFacturacion,ReciboGrafico.BOE2013TextoNumeroFacturas,ReciboGrafico.BOE2013Texto12013,ReciboGrafico.BOE2013Texto42013,ReciboGrafico.BOE2013TextoTotal,ReciboGrafico.BOE2013Importe12013,ReciboGrafico.BOE2013Importe42013,ReciboGrafico.BOE2013ImporteTotal,ReciboGrafico.BOE2013TextoSuplemento,ReciboGrafico.TextoBonosocial,ReciboGrafico.TextoPotencia22,ReciboGrafico.ConceptoAdicionalExtraSinIVA1,ReciboGrafico.ConceptoAdicionalExtraSinIVA2,REciboGrafico.ImporteAdicionalExtraSinIVA1,ReciboGrafico.ImporteAdicionalExtraSinIVA2,ReciboGrafico.TextoPlazoBS,ReciboGrafico.SerieContadorActiva,ReciboGrafico.RectificaaFra,FacturaPeaje.p1preciopotenciaAño,FacturaPeaje.p2preciopotenciaAño,FacturaPeaje.p3preciopotenciaAño,FacturaPeaje.p4preciopotenciaAño,FacturaPeaje.p5preciopotenciaAño,FacturaPeaje.p6preciopotenciaAño,GruposFacturacion.Descripcion as DesGrupo,Agentes.Nombre,ReciboGrafico.TextoREcargoCor,REciboGrafico.ImporteREcargoCor,ReciboGrafico.Tarifa,ReciboGrafico.OrdenPeaje,ReciboGrafico.iban,Abonados.idcontrato,ReciboGrafico.PrecioHonorariosP1,ReciboGrafico.PrecioHonorariosP2,ReciboGrafico.PrecioHonorariosP3,ReciboGrafico.PrecioHonorariosP4,ReciboGrafico.PrecioHonorariosP5,ReciboGrafico.PrecioHonorariosP6 " & " "
        Sentencia = Sentencia & ",ReciboGrafico.Autoconsumo,FacturaPeaje.ExcedenteP1,FacturaPeaje.ExcedenteP2,FacturaPeaje.ExcedenteP3,FacturaPeaje.ExcedenteP4,FacturaPeaje.ExcedenteP5,FacturaPeaje.ExcedenteP6, " &
                            "FacturaPeaje.PrecioExcedenteP1,FacturaPeaje.PrecioExcedenteP2,FacturaPeaje.PrecioExcedenteP3,FacturaPeaje.PrecioExcedenteP4,FacturaPeaje.PrecioExcedenteP5,FacturaPeaje.PrecioExcedenteP6," &
                            "FacturaPeaje.ImporteExcedenteP1,FacturaPeaje.ImporteExcedenteP2,FacturaPeaje.ImporteExcedenteP3,FacturaPeaje.ImporteExcedenteP4,FacturaPeaje.ImporteExcedenteP5,FacturaPeaje.ImporteExcedenteP6," &
                            "FacturaPeaje.TextoExcedenteP1,FacturaPeaje.TextoExcedenteP2,FacturaPeaje.TextoExcedenteP3,FacturaPeaje.TextoExcedenteP4,FacturaPeaje.TextoExcedenteP5,FacturaPeaje.TextoExcedenteP6," &
                            "FacturaPeaje.TextoExcedenteNoCompP1,FacturaPeaje.TextoExcedenteNoCompP2,FacturaPeaje.TextoExcedenteNoCompP3,FacturaPeaje.TextoExcedenteNoCompP4,FacturaPeaje.TextoExcedenteNoCompP5,FacturaPeaje.TextoExcedenteNoCompP6," &
                            "FacturaPeaje.ImporteExcedenteNoCompP1,FacturaPeaje.ImporteExcedenteNoCompP2,FacturaPeaje.ImporteExcedenteNoCompP3,FacturaPeaje.ImporteExcedenteNoCompP4,FacturaPeaje.ImporteExcedenteNoCompP5,FacturaPeaje.ImporteExcedenteNoCompP6 "

        Sentencia = Sentencia & " ,Abonados.AplazamientoPagoFacturas,Abonados.FechaIniAplazamientoPagoFacturas,Abonados.FechaFinAplazamientoPagoFacturas "

        Sentencia = Sentencia & " ,ReciboGrafico.Regularizadora,Facturapeaje.ImporteEnerActivaP1,FacturaPeaje.ImporteEnerActivaP2,Facturapeaje.ImporteEnerActivaP3,Facturapeaje.ImporteEnerActivaP4,Facturapeaje.ImporteEnerActivaP5,Facturapeaje.ImporteEnerActivaP6,Facturapeaje.ImporteEnerAccesoActivaP1,Facturapeaje.ImporteEnerAccesoActivaP2,Facturapeaje.ImporteEnerAccesoActivaP3,Facturapeaje.ImporteEnerAccesoActivaP4,Facturapeaje.ImporteEnerAccesoActivaP5,Facturapeaje.ImporteEnerAccesoActivaP6,Facturapeaje.ImporteEnerReActivaP1,Facturapeaje.ImporteEnerReActivaP2,Facturapeaje.ImporteEnerReActivaP3,Facturapeaje.ImporteEnerReActivaP4,Facturapeaje.ImporteEnerReActivaP5,Facturapeaje.ImporteEnerReActivaP6,FacturaPeaje.ConsumoRegularizadoActivaP1,FacturaPeaje.ConsumoRegularizadoActivaP2,FacturaPeaje.ConsumoRegularizadoActivaP3,FacturaPeaje.ConsumoRegularizadoActivaP4,FacturaPeaje.ConsumoRegularizadoActivaP5,FacturaPeaje.ConsumoRegularizadoActivaP6,FacturaPeaje.BonoSocialRegularizado "

        Sentencia = Sentencia & " ,FacturaPeaje.TextoPotInfAñoP1,FacturaPeaje.TextoPotInfAñoP2,FacturaPeaje.TextoPotInfAñoP3,FacturaPeaje.TextoPotInfAñoP4,FacturaPeaje.TextoPotInfAñoP5,FacturaPeaje.TextoPotInfAñoP6,FacturaPeaje.ImportePotInfAñoP1,FacturaPeaje.ImportePotInfAñoP2,FacturaPeaje.ImportePotInfAñoP3,FacturaPeaje.ImportePotInfAñoP4,FacturaPeaje.ImportePotInfAñoP5,FacturaPeaje.ImportePotInfAñoP6,FacturaPeaje.PrecioPotInfAñoP1,FacturaPeaje.PrecioPotInfAñoP2,FacturaPeaje.PrecioPotInfAñoP3,FacturaPeaje.PrecioPotInfAñoP4,FacturaPeaje.PrecioPotInfAñoP5,FacturaPeaje.PrecioPotInfAñoP6,FacturaPeaje.TextoEnerCapacitivaP6,FacturaPeaje.TotConsumoCapacitivaP6,FacturaPeaje.PrecioEnerCapacitivaP6,FacturaPeaje.ImporteEnerCapacitivaP6,FacturaPeaje.TextoCargoEnerP1,FacturaPeaje.TextoCargoEnerP2,FacturaPeaje.TextoCargoEnerP3,FacturaPeaje.TextoCargoEnerP4,FacturaPeaje.TextoCargoEnerP5,FacturaPeaje.TextoCargoEnerP6,FacturaPeaje.PrecioCargoEnerP1,FacturaPeaje.PrecioCargoEnerP2,FacturaPeaje.PrecioCargoEnerP3,FacturaPeaje.PrecioCargoEnerP4, FacturaPeaje.PrecioCargoEnerP5,FacturaPeaje.PrecioCargoEnerP6,FacturaPeaje.importecargoenerp1,FacturaPeaje.ImporteCargoEnerP2,FacturaPeaje.ImporteCargoEnerP3,FacturaPeaje.ImporteCargoEnerP4,FacturaPeaje.ImporteCargoEnerP5,FacturaPeaje.ImporteCargoEnerP6,FacturaPeaje.TextoCargoPotP1,FacturaPeaje.TextoCargoPotP2,FacturaPeaje.TextoCargoPotP3,FacturaPeaje.TextoCargoPotP4,FacturaPeaje.TextoCargoPotP5,FacturaPeaje.TextoCargoPotP6,FacturaPeaje.PrecioCargoPotP1,FacturaPeaje.PrecioCargoPotP2,FacturaPeaje.PrecioCargoPotP3,FacturaPeaje.PrecioCargoPotP4,FacturaPeaje.PrecioCargoPotP5,FacturaPeaje.PrecioCargoPotP6,FacturaPeaje.ImporteCargoPotP1,FacturaPeaje.ImporteCargoPotP2,FacturaPeaje.ImporteCargoPotP3,FacturaPeaje.ImporteCargoPotP4,FacturaPeaje.ImporteCargoPotP5,FActuraPeaje.ImporteCargoPotP6,ReciboGrafico.RecargoInfAno "

        Sentencia = Sentencia & ",ReciboGrafico.RecargoInfAnoRegula,FacturaPeaje.TextoPotInfAñoRegulaP1,FacturaPeaje.TextoPotInfAñoRegulaP2,FacturaPeaje.TextoPotInfAñoRegulaP3,FacturaPeaje.TextoPotInfAñoRegulaP4,FacturaPeaje.TextoPotInfAñoRegulaP5,FacturaPeaje.TextoPotInfAñoRegulaP6,FacturaPeaje.PrecioPotInfAñoRegulaP1,FacturaPeaje.PrecioPotInfAñoRegulaP2,FacturaPeaje.PrecioPotInfAñoRegulaP3,FacturaPeaje.PrecioPotInfAñoRegulaP4,FacturaPeaje.PrecioPotInfAñoRegulaP5,FacturaPeaje.PrecioPotInfAñoRegulaP6,FacturaPeaje.ImportePotInfAñoRegulaP1,FacturaPeaje.ImportePotInfAñoRegulaP2,FacturaPeaje.ImportePotInfAñoRegulaP3,FacturaPeaje.ImportePotInfAñoRegulaP4,FacturaPeaje.ImportePotInfAñoRegulaP5,FacturaPeaje.ImportePotInfAñoRegulaP6 "
        ' ExisteCodigoQR holds the first ten characters of the QR code, or an empty string when
        ' the code is null, giving the report a short field that shows whether a code exists.
        Sentencia = Sentencia & ",FacturaPeaje.salidap1ant,FacturaPeaje.salidap2ant,FacturaPeaje.salidap3ant,FacturaPeaje.salidap4ant,FacturaPeaje.salidap5ant,FacturaPeaje.salidap6ant,FacturaPeaje.salidap1act,FacturaPeaje.salidap2act,FacturaPeaje.salidap3act,FacturaPeaje.salidap4act,FacturaPeaje.salidap5act,FacturaPeaje.salidap6act,FacturaPeaje.salidap1consumo,FacturaPeaje.salidap2consumo,FacturaPeaje.salidap3consumo,FacturaPeaje.salidap4consumo,FacturaPeaje.salidap5consumo,FacturaPeaje.salidap6consumo,ReciboGrafico.PotenciaMaxAñoP1,ReciboGrafico.PotenciaMaxAñoP2,ReciboGrafico.PotenciaMaxAñoP3,ReciboGrafico.PotenciaMaxAñoP4,ReciboGrafico.PotenciaMaxAñoP5,ReciboGrafico.PotenciaMaxAñoP6,ReciboGrafico.FechaInicioPotencia,ReciboGrafico.CodigoQr,ReciboGrafico.CodigoQRImagen,left(isnull(recibografico.codigoqr,''),10) as ExisteCodigoQR,Abonados.Agente "
        Sentencia = Sentencia & ",FacturaPeaje.ImportePagoTDAP1,FacturaPeaje.TextoPagoTDAP1,FacturaPeaje.ImportePagoTDAP2,FacturaPeaje.TextoPagoTDAP2,FacturaPeaje.ImportePagoTDAP3,FacturaPeaje.TextoPagoTDAP3,FacturaPeaje.ImportePagoTDAP4,FacturaPeaje.TextoPagoTDAP4,FacturaPeaje.ImportePagoTDAP5,FacturaPeaje.TextoPagoTDAP5,FacturaPeaje.ImportePagoTDAP6,FacturaPeaje.TextoPagoTDAP6 "
        Sentencia = Sentencia & ",FacturaPeaje.ImporteExcedenteBolsaP1,FacturaPeaje.ImporteExcedenteBolsaP2,FacturaPeaje.ImporteExcedenteBolsaP3,FacturaPeaje.ImporteExcedenteBolsaP4,FacturaPeaje.ImporteExcedenteBolsaP5,FacturaPeaje.ImporteExcedenteBolsaP6,FacturaPeaje.TextoExcedenteBolsaP1,FacturaPeaje.TextoExcedenteBolsaP2,FacturaPeaje.TextoExcedenteBolsaP3,FacturaPeaje.TextoExcedenteBolsaP4,FacturaPeaje.TextoExcedenteBolsaP5,FacturaPeaje.TextoExcedenteBolsaP6 "
        Sentencia = Sentencia & ",FacturaPeaje.precioajustegasp1,FacturaPeaje.precioajustegasp2,FacturaPeaje.precioajustegasp3,FacturaPeaje.precioajustegasp4,FacturaPeaje.precioajustegasp5,FacturaPeaje.precioajustegasp6 "
        Sentencia = Sentencia & ",ReciboGrafico.BolsaPendienteP1,ReciboGrafico.BolsaPendienteP2,ReciboGrafico.BolsaPendienteP3,ReciboGrafico.BolsaPendienteP4,ReciboGrafico.BolsaPendienteP5,ReciboGrafico.BolsaPendienteP6,Abonados.IsAjusteCapGas    "

        ' SELECT INTO creates the work table from the query's columns. ReciboGrafico drives the
        ' query and every other join is a LEFT JOIN, so each selected ReciboGrafico row is kept
        ' even without peaje data; Abonados hangs off FacturaPeaje, so its columns are null in
        ' that case. Joins such as FacturaPeajeLineas and [ORDEN LIBRETAS] can match several rows,
        ' giving one work-table row per combination. The complaint texts use the billing province
        ' when the client has a billing DNI and the holder's province otherwise, taking the lowest
        ' complaint code for that province.
        Sentencia = Sentencia & " into " & RPTNUevo & " From ((((ReciboGrafico LEFT Join FacturaPeaje on (ReciboGrafico.empresa = FacturaPeaje.empresa) and (ReciboGrafico.añolectura = FacturaPeaje.año) and (ReciboGrafico.bimlectura = FacturaPeaje.mes) and (ReciboGrafico.codAbonado = FacturaPeaje.codabonado) and (ReciboGrafico.NumFactura = FacturaPeaje.NumFactura)) LEFT JOIN Abonados on FacturaPeaje.Empresa=Abonados.Empresa and FacturaPeaje.CodAbonado=Abonados.CodAbonado) left join FacturaElectronicatextos on Abonados.empresa=FacturaElectronicatextos.empresa and Abonados.FacturaElectronicaManual=FacturaElectronicatextos.Codigo LEFT JOIN FacturaPeajeLineas on FacturaPeaje.Empresa=FacturaPeajeLineas.Empresa and FacturaPeaje.Año=FActuraPeajeLineas.Año and FacturaPeaje.Mes=FActuraPeajeLineas.Mes and FacturaPeaje.CodAbonado=FActuraPeajeLineas.CodAbonado and FacturaPeaje.NumFactura=FActuraPeajeLineas.NumFactura) left join RecibosCaja on ReciboGrafico.empresa=RecibosCaja.codigo_empresa and ReciboGrafico.CodAbonado=RecibosCaja.codigo_cliente and ReciboGrafico.NumFactura=RecibosCaja.Numero_Recibo LEFT JOIN [ORDEN LIBRETAS] ON ReciboGrafico.Empresa = [ORDEN LIBRETAS].empresa AND ReciboGrafico.CodAbonado = [ORDEN LIBRETAS].codabonado) left join EmpresasDistribuidoras on FacturaPeaje.empresa=EmpresasDistribuidoras.empresa and FacturaPeaje.EmpCualificadoPeaje=EmpresasDistribuidoras.codigo LEFT JOIN Tablafpago ON ReciboGrafico.[ENERGIA-CAL] = Tablafpago.[fpa-cod] AND ReciboGrafico.Empresa = Tablafpago.[fpa-emp] left join ReclamacionesFacturasProvincias on Abonados.empresa=ReclamacionesFacturasProvincias.empresa and (case isnull(Abonados.dnifactu,'') when '' then Abonados.ProvinciaTitular else Abonados.ProvinciaFactu end)=ReclamacionesFacturasProvincias.Provincia left join ReclamacionesFacturasTextos on ReclamacionesFacturasProvincias.empresa=ReclamacionesFacturasTextos.empresa and ReclamacionesFacturasTextos.Codigo =(Select min(codigoreclamacion) from ReclamacionesFacturasProvincias as R1 where Abonados.empresa=R1.empresa and (case isnull(Abonados.dnifactu,'') when '' then ProvinciaTitular else Abonados.ProvinciaFactu end)=R1.Provincia) left join TablaIvaEmp on Abonados.empresa=TablaIvaEmp.[iva-emp] and Abonados.TipoIva=TablaIvaEmp.[iva-cla] left join Domicilios as DomiciliosFactu on Abonados.empresa=DomiciliosFactu.empresa and Abonados.CiudadFactu=DomiciliosFactu.Ciudad and Abonados.CalleFactu=DomiciliosFactu.Codigo  left join Ciudades as CiudadesFactu on Abonados.empresa=CiudadesFactu.empresa and Abonados.CiudadFactu=CiudadesFactu.Codigo "

        Sentencia = Sentencia & "left join GruposFacturacion on ReciboGrafico.empresa=GruposFacturacion.empresa and ReciboGrafico.[e-dia]=GruposFacturacion.codigo left join Agentes on Abonados.empresa=Agentes.empresa and Abonados.agente=Agentes.numero "

        ' The company filter is followed by the pairs from Condi, which starts with "and", so the
        ' clause reads "empresa = X and ((...) or (...))".
        Sentencia = Sentencia & " WHERE ReciboGrafico.empresa= " & Datos.CodigoEmpresa & " " & Condi & " "

        SDTM.CommandText = Sentencia
        ' The shared connection is opened only when it is closed and is left open afterwards,
        ' which every later command on it relies on.
        If Datos.db.State <> ConnectionState.Open Then
            Datos.db.Open()
        End If
        ' A timeout of zero lets the SELECT INTO run with no time limit.
        SDTM.CommandTimeout = 0
        SDTM.ExecuteNonQuery()

        ' This reads the whole work table back, adding each client's AltaTension and
        ' VariosTipoReport. Rows are sorted by those two columns so that rows using the same
        ' template come one after another and the template is reloaded only when the pair changes.
        ' The join uses the work table's CodAbonado column, which is the FacturaPeaje one.
        Dim sqlAdaptador5 As New SqlClient.SqlCommand("SELECT " & RPTNUevo & ".*,Abonados.AltaTension,Abonados.VariosTipoReport FROM " & RPTNUevo & " left join abonados on " & RPTNUevo & ".codabonado=abonados.codabonado and " & RPTNUevo & ".empresa=abonados.empresa order by Abonados.AltaTension,Abonados.VariosTipoReport", Datos.db)
        Dim DAT1 As New SqlDataAdapter(sqlAdaptador5)
        Dim SQLB As New SqlCommandBuilder(DAT1)
        Dim DataTable1 As New DataTable

        DAT1.Fill(DataTable1)
        ' The multi-row joins can give DataTable1 more rows than there were selected invoices, so
        ' the bar is rescaled to its row count.
        pbr.Maximum = DataTable1.Rows.Count

        ' Company data and invoice texts do not depend on the invoice, so they are read once and
        ' bound to every report as tables 1 and 2.
        Dim sqlAdaptador6 As New SqlClient.SqlCommand("SELECT * FROM EMPRESA", Datos.db)
        Dim DAT5 As New SqlDataAdapter(sqlAdaptador6)
        Dim DatosEmp As New DataTable
        DAT5.Fill(DatosEmp)

        Dim sqlAdaptador8 As New SqlClient.SqlCommand("SELECT * FROM TEXTOFACTURA", Datos.db)
        Dim DAT7 As New SqlDataAdapter(sqlAdaptador8)

        Dim DatosTextoFactura As New DataTable
        DAT7.Fill(DatosTextoFactura)

        ' Each work-table row gets one pass: choose and load the template, rebuild the per-invoice
        ' view, bind the data, export the PDF and record the result.
        For I As Integer = 0 To DataTable1.Rows.Count - 1
            If parametro3modelos Then
                If I = 0 Then
                    Dim tt As String = ""
                    ' ISNULL gives '2.0A' when the tariff has no name. With no matching client the
                    ' query returns nothing, which Convert.ToString turns into an empty string,
                    ' leading to the default FactML.
                    Dim SC As New SqlCommand("SELECT ISNULL(NOMBRETARIFA,'2.0A') AS TARIFA FROM ABONADOS A INNER JOIN TARIFAPEAJEs T ON A.EMPRESA=t.EMPRESA AND A.TARIFAPEAJE=T.CODIGO WHERE A.EMPRESA=@EMPRESA AND A.CODABONADO=@ABONADO", Datos.db)
                    SC.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
                    SC.Parameters.Add("@ABONADO", SqlDbType.Int).Value = DataTable1.Rows(I)("CodAbonadoGrafico")
                    If Datos.db.State <> ConnectionState.Open Then
                        Datos.db.Open()
                    End If
                    tt = System.Convert.ToString(SC.ExecuteScalar)

                    If tt.Length < 1 Then
                        TipoReport = "FactML"
                    Else

                        ' Only the tariff's first character counts: a name starting with 3, such
                        ' as 3.0A, selects FactMLAT, one starting with 6 selects FactMLAT6, and 2
                        ' or anything else selects FactML.
                        Select Case tt.Substring(0, 1)
                            Case "2"
                                TipoReport = "FactML"

                            Case "3"
                                TipoReport = "FactMLAT"
                            Case "6"
                                TipoReport = "FactMLAT6"
                            Case Else
                                TipoReport = "FactML"

                        End Select
                    End If

                    ' GLB_RPTRUT is prepended as the folder of the .rpt files, giving the full
                    ' path that both Load and the RPTAnterior comparison use.
                    TipoReport = Datos.GLB_RPTRUT & TipoReport & ".rpt"
                End If

                lblProgreso.Refresh()

                ' A template is loaded only when its path differs from the one already loaded. The
                ' previous ReportDocument is closed and disposed first so that its resources are
                ' released before the replacement is created and loaded from disk.
                If RPTAnterior <> TipoReport Then
                    lblProgreso.Text = "Cargando Plantilla de Factura " & IIf(AMTipo = 0, "Baja Tension", "Alta Tension") & "..."
                    PanelInformacion.Refresh()
                    RPTAnterior = TipoReport
                    If RptAbono IsNot Nothing Then
                        RptAbono.Close()
                        RptAbono.Dispose()
                    End If
                    RptAbono = New ReportDocument
                    RptAbono.Load(TipoReport)
                End If
            Else


                ' Any AltaTension value other than exactly "No" counts as high voltage.
                If DataTable1.Rows(I)("AltaTension") = "No" Then
                    AMTipo = 0
                Else
                    AMTipo = 1
                End If
                ' When VariosTipoReport() returns 1, the client's VariosTipoReport column supplies
                ' the template suffix, and an empty value falls back to "A"; otherwise every
                ' client uses "A".
                If VariosTipoReport() = 1 Then
                    If DataTable1.Rows(I)("VariosTipoReport").ToString <> "" Then
                        DIAT = DataTable1.Rows(I)("VariosTipoReport")
                    Else
                        DIAT = "A"
                    End If

                Else
                    DIAT = "A"
                End If

                FFTipo = AMTipo
                DIATP = DIAT

                ' rbNormal chooses between the normal templates and the web ones, each of which
                ' has a low-voltage and a high-voltage form.
                If rbNormal.Checked Then
                    If AMTipo = 0 Then
                        TipoReport = "FactML"
                    Else
                        TipoReport = "FactMLAT"
                    End If
                Else
                    If AMTipo = 0 Then
                        TipoReport = "FactMLweb"
                    Else
                        TipoReport = "FactMLATweb"
                    End If
                End If
                TipoReport = Datos.GLB_RPTRUT & TipoReport & ".rpt"
                ' A suffix other than "A" goes before the extension, which is done by dropping the
                ' last four characters, ".rpt". For example, a path ending in FactMLATweb.rpt with
                ' DIAT "B" becomes one ending in FactMLATwebB.rpt.
                If DIAT <> "A" Then
                    TipoReport = TipoReport.Substring(0, TipoReport.Length - 4) & DIAT & ".rpt"
                End If

                lblProgreso.Refresh()
                ' The rows were sorted by AltaTension and VariosTipoReport, so this check usually
                ' fires once per group of rows rather than once per invoice.
                If RPTAnterior <> TipoReport Then
                    lblProgreso.Text = "Cargando Plantilla de Factura " & IIf(AMTipo = 0, "Baja Tension", "Alta Tension") & "..."
                    PanelInformacion.Refresh()
                    RPTAnterior = TipoReport
                    If RptAbono IsNot Nothing Then
                        RptAbono.Close()
                        RptAbono.Dispose()
                    End If
                    RptAbono = New ReportDocument
                    RptAbono.Load(TipoReport)
                End If

            End If


            lblProgreso.Text = "Procesando Factura " & I + 1 & " de " & gridDatos.SelectedRows.Count & " ..."
            lblProgreso.Refresh()

            ' ErrorActual is cleared for each row, so only a failure during this row's steps,
            ' which the L5 handler flags, makes the update below clear the PDF columns.
            ErrorActual = False
            ' The invoice and client are read from the ReciboGrafico aliases; NIF is used in the
            ' file name when NombreNIF is set.
            NumFactura = DataTable1.Rows(I)("NumFacturaGrafico")
            Cliente = DataTable1.Rows(I)("CodAbonadoGrafico")
            NIF = DataTable1.Rows(I)("NIF")

            ' L5 writes FactuActual and ClienteActual into the error log, and they are set here,
            ' before the view, export and update steps, so that a failure in those steps is logged
            ' under this invoice.
            FactuActual = NumFactura
            ClienteActual = Cliente

            pbr.Value = I + 1
            Label2.Refresh()

            ' The view's name includes the company and user codes, and it is dropped before it is
            ' made again, because CREATE VIEW fails if the view already exists.
            BorrarVista(VistaUsuario)

            ' CodAbonado and Numfactura in the work table are the FacturaPeaje columns, while the
            ' values compared here come from the ReciboGrafico aliases; the join condition makes
            ' both equal whenever a FacturaPeaje row exists. The view therefore holds every
            ' work-table row of this one invoice, including one per invoice line.
            Sentencia = "Select * From " & RPTNUevo & " where CodAbonado=" & Cliente & " and Numfactura=" & NumFactura & ""
            SDTM.CommandText = "CREATE VIEW " & VistaUsuario & " AS " & Sentencia & ""
            If db.State <> ConnectionState.Open Then db.Open()
            SDTM.CommandTimeout = 0
            SDTM.ExecuteNonQuery()

            rutaDestino = AppPath(False) & "\CreacionPDF\PDFTestsinif.exe"
            ' The FacturasPDF folder is ensured first, and then the Email or Web subfolder chosen
            ' by filtroEmail, so the subfolder is always created under an existing parent.
            rutatemp = AppPath(False) & "\FacturasPDF"
            If Not Directory.Exists(rutatemp) Then MkDir(rutatemp)

            If filtroEmail.Checked Then
                rutatemp = AppPath(False) & "\FacturasPDF\Email"
            Else
                rutatemp = AppPath(False) & "\FacturasPDF\Web"
            End If


            If Not Directory.Exists(rutatemp) Then
                MkDir(rutatemp)

            End If

            ' Files are named NIF_invoice.pdf when NombreNIF is set and client_invoice.pdf
            ' otherwise, so client 1234 with invoice 5678 gives 1234_5678.pdf.
            If NombreNIF Then
                fichero = rutatemp & "\" & NIF & "_" & NumFactura & ".pdf"
            Else
                fichero = rutatemp & "\" & Cliente & "_" & NumFactura & ".pdf"
            End If

            ' Dir returns an empty string when the file does not exist. An existing file from an
            ' earlier run is deleted so the export writes a new one, and a failed export leaves no
            ' older file behind under that name.
            If Dir(fichero) <> "" Then Kill(fichero)

            ' Reading through the view gives exactly the work-table rows of this client and
            ' invoice, which become the report's main data.
            Dim sqlAdaptador As New SqlClient.SqlCommand("SELECT * FROM " & VistaUsuario, Datos.db)
            Dim DAT As New SqlDataAdapter(sqlAdaptador)
            Dim DatosReally As New DataTable
            DAT.Fill(DatosReally)


            ' Tables are bound by position, so every template must list its tables in this order:
            ' invoice rows first, then EMPRESA, then TEXTOFACTURA.
            RptAbono.Database.Tables(0).SetDataSource(DatosReally)
            RptAbono.Database.Tables(1).SetDataSource(DatosEmp)
            RptAbono.Database.Tables(2).SetDataSource(DatosTextoFactura)


            ' Formula text uses Crystal formula syntax, so the values are written as quoted string
            ' literals: 'S' when optCon is checked and 'N' otherwise.
            If optCon.Checked Then
                RptAbono.DataDefinition.FormulaFields("CON").Text = "'S'"
            Else

                RptAbono.DataDefinition.FormulaFields("CON").Text = "'N'"

            End If

            RptAbono.DataDefinition.FormulaFields("TIPO").Text = ""

            ' If the export raises an error, L5 sets ErrorActual and resumes at the next
            ' statement, which is the check below, so the failed invoice takes the second branch.
            RptAbono.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat, fichero)
            If Not ErrorActual Then
                ' On success, the invoice's row in FACTURASPDFCLIENTES gets the file path, the
                ' current time and the user code, matched on company and invoice number only.
                Dim SD As New SqlClient.SqlCommand("UPDATE FACTURASPDFCLIENTES SET NOMBREPDF=@NOM,FECHAGENERADO=@FECHAGEN, GESTORGENERADO=@GESTORGEN WHERE EMPRESA=@EMPRESA AND FACTURA=@FAC ", db)
                SD.Parameters.Add("@FECHAGEN", SqlDbType.DateTime).Value = Now
                SD.Parameters.Add("@GESTORGEN", SqlDbType.Int).Value = CodigoUsuario
                SD.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                SD.Parameters.Add("@FAC", SqlDbType.Int).Value = NumFactura
                SD.Parameters.Add("@NOM", SqlDbType.NVarChar).Value = fichero
                If db.State <> ConnectionState.Open Then db.Open()
                SD.ExecuteNonQuery()
            Else
                ' After a failure, the same row has its path, time and user set to null, so it
                ' does not point at a file that was not produced.
                Dim SD As New SqlClient.SqlCommand("UPDATE FACTURASPDFCLIENTES SET NOMBREPDF=@NOM,FECHAGENERADO=@FECHAGEN, GESTORGENERADO=@GESTORGEN WHERE EMPRESA=@EMPRESA AND FACTURA=@FAC ", db)
                SD.Parameters.Add("@FECHAGEN", SqlDbType.DateTime).Value = DBNull.Value
                SD.Parameters.Add("@GESTORGEN", SqlDbType.Int).Value = DBNull.Value
                SD.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                SD.Parameters.Add("@FAC", SqlDbType.Int).Value = NumFactura
                SD.Parameters.Add("@NOM", SqlDbType.NVarChar).Value = DBNull.Value
                If db.State <> ConnectionState.Open Then db.Open()
                SD.ExecuteNonQuery()
            End If
            ' The per-invoice table and adapter are released and a collection is forced on every
            ' row, which keeps memory use down over long batches.
            sqlAdaptador = Nothing
            DAT = Nothing
            DatosReally = Nothing
            GC.Collect()

        Next

        ' Once the loop ends, the shared company and text tables are released as well.
        sqlAdaptador6 = Nothing
        DAT5 = Nothing
        DatosEmp = Nothing
        sqlAdaptador8 = Nothing
        DAT7 = Nothing
        DatosTextoFactura = Nothing


        ' The last template loaded is disposed and its reference is cleared.
        RptAbono.Dispose()
        RptAbono.Close()
        GC.Collect()


        RptAbono = Nothing

        ' Dropping the view and the work table leaves neither behind, so the next run for this
        ' company and user can create them again.
        BorrarVista(VistaUsuario)
        BorrarTabla(RPTNUevo)

        If HayError Then
            ' This StreamWriter constructor overwrites the log on each run, so the file holds only
            ' this batch's errors, one line per handled error with its client and invoice.
            ' Process.Start then opens the file with the program associated with .txt files.
            Dim sw As StreamWriter = New StreamWriter(AppPath(True) & "logExportacionPDF.txt")
            sw.WriteLine(DetErrores)
            sw.Flush()
            sw.Close()
            MessageBox.Show("Se produjo algún error durante el proceso, puede consultar el log en: " & AppPath(True) & "logExportacionPDF.txt" & "", "Welnerio")
            System.Diagnostics.Process.Start(AppPath(True) & "logExportacionPDF.txt")
        Else
            MessageBox.Show("Proceso Terminado Correctamente", "Welnerio")
        End If
        PanelInformacion.Visible = False
        MostrarDatos()
        Exit Sub

' This is the error handler for the whole method. It marks both the batch and the current invoice
' as failed, appends the current client, invoice and error text to DetErrores, and Resume Next
' continues at the statement after the failing one, so one bad invoice does not stop the others.
L5:
        HayError = True
        ErrorActual = True
        DetErrores = DetErrores & "Cliente: " & ClienteActual & ", Factura:" & FactuActual & ". " & Err.Description & vbCrLf
        Resume Next

    End Sub

End Class
