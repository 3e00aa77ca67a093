' Loads the selected invoice into a Crystal Reports template and shows it in the crv viewer on
' this form. The click handler first picks a template file: either from the client's tariff name
' (when parametro3modelos is set) or from the grid's AltaTension column and the rbNormal option.
' It then recreates a SQL view named per company and user that joins the receipt, toll-invoice,
' client and lookup tables for one invoice. It fills three DataTables (that view, EMPRESA and
' TEXTOFACTURA) into the report's tables by position. Runtime errors jump to a handler that
' records the failing client and invoice, then resumes at the next statement, so messages pile up
' in mensaje rather than stopping the run.
Imports System.Security.Principal
Partial Public Class frmControlFactuWeb
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works on the first entry of gridDatos.SelectedRows only, because i1 is set to 0 and never
    ''' changed; every row lookup below goes through that index.
    ''' </summary>
    Private Sub ToolStripButton1_Click_1(sender As Object, e As EventArgs) Handles ToolStripButton1.Click

        ' From here on any runtime error jumps to salir, which logs it and resumes with the
        ' statement after the one that failed, so later steps still run on partial state.
        On Error GoTo salir

        ' Stops before anything is opened or shown when nothing is selected.
        If gridDatos.SelectedRows.Count = 0 Then
            MessageBox.Show("No tiene seleccionada ninguna Factura", "Welnerio")
            Exit Sub
        End If

        ' mensaje collects one line per trapped error and hayerror records that at least one
        ' happened; both are written only by the salir handler.
        Dim mensaje As String = ""
        Dim hayerror As Boolean = False

        ' Any answer other than Yes leaves the form unchanged.
        If MessageBox.Show("¿Desea generar los PDF de las Facturas Seleccionadas?", "Welnerio", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
            Exit Sub
        End If


        ' trp first holds a bare template name and later, after the path prefix and ".rpt" are
        ' added, the full file path passed to rp.Load.
        Dim trp As String

        trp = "FactML"
        Dim cmd As SqlClient.SqlCommand
        Dim dr As SqlClient.SqlDataAdapter
        Dim dtRecibo As DataTable
        Dim sql As String
        Dim cmd1 As SqlClient.SqlCommand
        Dim dr1 As SqlClient.SqlDataAdapter
        Dim db1 As DataTable

        ' The bar's maximum is the selection count, while pbr.Value is set once below to i1 + 1.
        pbr.Value = 0
        pbr.Maximum = gridDatos.SelectedRows.Count

        ' The panel is refreshed by hand because the work below runs on the UI thread and the form
        ' would not repaint on its own.
        PanelInformacion.Visible = True
        PanelInformacion.BringToFront()
        PanelInformacion.Refresh()


        Dim CmdVistas As New SqlClient.SqlCommand
        CmdVistas.Connection = db
        ' -1 matches neither Tipo value, so the first comparison in the non-tariff branch always
        ' loads a template.
        Dim TipoActual As Integer = -1
        Dim Tipo As Integer = 0

        ' Stays Nothing until a template is loaded; the early exit after the view step checks for
        ' this before closing it.
        Dim rp As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing

        Dim i1 As Integer = 0

        ' Tariff mode: the template follows the first character of the client's tariff name rather
        ' than the grid's AltaTension column.
        If parametro3modelos Then
            If i1 = 0 Then
                Dim tar As String = ""
                ' ISNULL turns a null NOMBRETARIFA into '2.0A', which later selects FactML; the
                ' join needs a matching TARIFAPEAJES row for the client's TARIFAPEAJE code.
                Dim cmd11 As New SqlClient.SqlCommand("SELECT ISNULL(NOMBRETARIFA,'2.0A') AS TARIFA FROM ABONADOS A INNER JOIN TARIFAPEAJEs T ON A.EMPRESA=t.EMPRESA AND A.TARIFAPEAJE=T.CODIGO WHERE A.EMPRESA=@EMPRESA AND A.CODABONADO=@ABONADO", db)
                cmd11.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                cmd11.Parameters.Add("@ABONADO", SqlDbType.Int).Value = dtDatos.Rows(gridDatos.SelectedRows(i1))("Cliente")
                ' Opens the shared connection only when it is not already open, so a connection
                ' left open by earlier work is reused.
                If db.State <> ConnectionState.Open Then db.Open()
                ' Convert.ToString gives an empty string both when no row matches (Nothing) and
                ' for DBNull, and the length test below sends that case to FactML.
                tar = System.Convert.ToString(cmd11.ExecuteScalar())
                If tar.Length < 1 Then
                    trp = "FactML"
                Else

                    ' Only the first character counts, e.g. "3.0A" gives "3" and FactMLAT, "6.1"
                    ' gives FactMLAT6, and "2.0A" or any other leading character gives FactML.
                    Select Case tar.Substring(0, 1)
                        Case "2"
                            trp = "FactML"
                        Case "3"
                            trp = "FactMLAT"
                        Case "6"
                            trp = "FactMLAT6"
                        Case Else
                            trp = "FactML"
                    End Select
                End If

            End If
            ' Every template other than FactML is treated as high voltage (Tipo 1), which only
            ' changes the progress label text here.
            If trp <> "FactML" Then Tipo = 1
            ' GLB_RPTRUT is used as a folder prefix, e.g. a prefix ending in a separator plus
            ' "FactMLAT" plus ".rpt"; a missing separator in it would produce a bad path.
            trp = GLB_RPTRUT & trp & ".rpt"
            lblProgreso.Text = "Cargando Plantilla de Factura " & IIf(Tipo = 0, "Baja Tension", "Alta Tension") & "..."
            PanelInformacion.Refresh()
            lblProgreso.Refresh()
            rp = New CrystalDecisions.CrystalReports.Engine.ReportDocument
            ' A load failure is trapped by salir, leaving rp as an unloaded document that the
            ' later SetDataSource calls will also fail on.
            rp.Load(trp)
        Else


            ' The comparison is with the exact text "No"; any other value, including different
            ' casing, selects the high-voltage templates.
            If dtDatos.Rows(gridDatos.SelectedRows(i1))("AltaTension") = "No" Then
                Tipo = 0
            Else
                Tipo = 1
            End If


            ' Loads a template only when the voltage type changes from the one already loaded, so
            ' rp is reused while Tipo stays the same.
            If TipoActual <> Tipo Then

                TipoActual = Tipo


                ' rbNormal picks the plain templates (FactML, FactMLAT); otherwise the "web"
                ' variants with the same voltage split are used.
                If rbNormal.Checked Then
                    If Tipo = 0 Then
                        trp = "FactML"
                    Else
                        trp = "FactMLAT"
                    End If

                Else
                    If Tipo = 0 Then
                        trp = "FactMLweb"
                    Else
                        trp = "FactMLATweb"
                    End If
                End If


                trp = GLB_RPTRUT & trp & ".rpt"
                lblProgreso.Text = "Cargando Plantilla de Factura " & IIf(Tipo = 0, "Baja Tension", "Alta Tension") & "..."
                PanelInformacion.Refresh()
                lblProgreso.Refresh()
                rp = New CrystalDecisions.CrystalReports.Engine.ReportDocument
                rp.Load(trp)
            End If

        End If


        ' With i1 at 0 and three rows selected this reads "Procesando Factura 1 de 3 ...".
        lblProgreso.Text = "Procesando Factura " & (i1 + 1) & " de " & gridDatos.SelectedRows.Count & " ..."
        lblProgreso.Refresh()
        Dim NumFac, NumAbo As Integer
        ' FactuActual and ClienteActual are set before any database work so the salir handler can
        ' name the invoice being processed when a later step fails.
        ErrorActual = False
        NumFac = dtDatos.Rows(gridDatos.SelectedRows(i1))("Factura")
        NumAbo = dtDatos.Rows(gridDatos.SelectedRows(i1))("Cliente")
        FactuActual = NumFac
        ClienteActual = NumAbo

        pbr.Value = i1 + 1
        Label2.Refresh()
        ' Appending the trimmed company and user codes gives each company and user pair its own
        ' view name, so two users do not rebuild the same view.
        Dim VistaUsuario As String = "consultarecibográfico" & CodigoEmpresa.Trim & CodigoUsuario.Trim
        ' Runs before CREATE VIEW because SQL Server refuses to create a view whose name already
        ' exists.
        BorrarVista(VistaUsuario)

            ' ReciboGrafico is the driving table; the joins below are all LEFT JOINs, so a receipt
            ' row appears even when the toll invoice, client or lookup rows are missing, with
            ' nulls in their columns.
            sql = "SELECT ReciboGrafico.Empresa, ReciboGrafico.CodAbonado as CodAbonadoGrafico, ReciboGrafico.AñoLectura, ReciboGrafico.bimLectura, ReciboGrafico.NombreAbonado, ReciboGrafico.Nombre2Abonado, ReciboGrafico.CodPostal1, ReciboGrafico.CodPostal2, ReciboGrafico.NumFactura as NumFacturaGrafico, ReciboGrafico.Fecha, ReciboGrafico.Poliza, ReciboGrafico.cnae, ReciboGrafico.periodo, ReciboGrafico.Nif, ReciboGrafico.Nombrecalle, ReciboGrafico.numdomicilio, ReciboGrafico.extnumerodomici1, ReciboGrafico.[texto-ciudad], ReciboGrafico.[texto-ciudad1], ReciboGrafico.nombretarifa, ReciboGrafico.boe, ReciboGrafico.pckw_ab, ReciboGrafico.pckwnoc, ReciboGrafico.textopotencia1, ReciboGrafico.textopotencia2, ReciboGrafico.modo, ReciboGrafico.textodisriminador, ReciboGrafico.textoaltabaja, ReciboGrafico.numaltabaja, ReciboGrafico.fechalectura,ReciboGrafico.FechaLecturaAnt,ReciboGrafico.CodigoBarras,ReciboGrafico.R,ReciboGrafico.contadoractiva, ReciboGrafico.contadorreactiva, ReciboGrafico.textolibre, ReciboGrafico.potenciafacturar, ReciboGrafico.diasfacturar1, ReciboGrafico.ptspotencia, ReciboGrafico.impuesto, ReciboGrafico.simpuesto, ReciboGrafico.coeficiente, ReciboGrafico.totalimpuesto, ReciboGrafico.talqreac, ReciboGrafico.baseimponible as BaseImponibleGrafico, ReciboGrafico.iva as IvaGrafico, ReciboGrafico.importeiva, ReciboGrafico.importe, ReciboGrafico.pormorato, ReciboGrafico.porcarbon, ReciboGrafico.[ban2-nom], ReciboGrafico.dirpago1, ReciboGrafico.dirpago2, ReciboGrafico.numcuenta, ReciboGrafico.plazo1, ReciboGrafico.plazo2, ReciboGrafico.CUPS, Abonados.Corte as Idioma, Abonados.acfactura, " & " FacturaPeaje.Año, FacturaPeaje.mes, FacturaPeaje.CodAbonado, FacturaPeaje.NumFactura, FacturaPeaje.ConsumoP1, FacturaPeaje.ConsumoP2, " & " FacturaPeaje.ConsumoP3, FacturaPeaje.ConsumoP4, FacturaPeaje.ConsumoP5, FacturaPeaje.ConsumoP6, FacturaPeaje.TotConsumoP1, FacturaPeaje.TotConsumoP2, FacturaPeaje.TotConsumoP3, " & " FacturaPeaje.TotConsumoP4, FacturaPeaje.TotConsumoP5, FacturaPeaje.TotConsumoP6, FacturaPeaje.LecturaMaxP1, FacturaPeaje.LecturaMaxP2, FacturaPeaje.LecturaMaxP3, FacturaPeaje.LecturaMaxP4, " & " FacturaPeaje.LecturaMaxP5, FacturaPeaje.LecturaMaxP6, FacturaPeaje.PotContP1, " & " FacturaPeaje.PotContP2, FacturaPeaje.PotContP3, FacturaPeaje.PotContP4, FacturaPeaje.PotContP5, " & " FacturaPeaje.PotContP6, FacturaPeaje.TextoPotP1, FacturaPeaje.TextoPotP2, FacturaPeaje.TextoPotP3, FacturaPeaje.TextoPotP4, FacturaPeaje.TextoPotP5, FacturaPeaje.TextoPotP6, " & " FacturaPeaje.ImportePotP1, FacturaPeaje.ImportePotP2, FacturaPeaje.ImportePotP3, FacturaPeaje.ImportePotP4, FacturaPeaje.ImportePotP5, " & " FacturaPeaje.ImportePotP6 , FacturaPeaje.TextoEnerP1, FacturaPeaje.TextoEnerP2, FacturaPeaje.TextoEnerP3, FacturaPeaje.TextoEnerP4, FacturaPeaje.TextoEnerP5, " & " FacturaPeaje.TextoEnerP6, FacturaPeaje.ImporteEnerP1, FacturaPeaje.ImporteEnerP2, FacturaPeaje.ImporteEnerP3, FacturaPeaje.ImporteEnerP4, FacturaPeaje.ImporteEnerP5, " & " FacturaPeaje.ImporteEnerP6, FacturaPeaje.TextP1, FacturaPeaje.TextP2, FacturaPeaje.TextP3, FacturaPeaje.TextP4, FacturaPeaje.TextP5, FacturaPeaje.TextP6, FacturaPeaje.TextoMaxP1, " & " FacturaPeaje.TextoMaxP2, FacturaPeaje.TextoMaxP3, FacturaPeaje.TextoMaxP4, FacturaPeaje.TextoMaxP5, FacturaPeaje.TextoMaxP6, FacturaPeaje.ImporteMaxP1, FacturaPeaje.ImporteMaxP2, " & " FacturaPeaje.ImporteMaxP3, FacturaPeaje.ImporteMaxP4, FacturaPeaje.ImporteMaxP5, FacturaPeaje.ImporteMaxP6, FacturaPeaje.[Tension Suministro], FacturaPeaje.NivelTension, FacturaPeaje.TransPropio, " & " FacturaPeaje.PotTrans, FacturaPeaje.CantRecP1, FacturaPeaje.CantRecP2, FacturaPeaje.CantRecP3, FacturaPeaje.CantRecP4, FacturaPeaje.CantRecP5, FacturaPeaje.CantRecP6 , FacturaPeaje.PerdidasP1, " & " FacturaPeaje.PerdidasP2, FacturaPeaje.PerdidasP3, FacturaPeaje.PerdidasP4, FacturaPeaje.PerdidasP5, FacturaPeaje.PerdidasP6, FacturaPeaje.TipoPeriodo, FacturaPeaje.AM, " & " FacturaPeaje.BaseImponible , FacturaPeaje.Iva, FacturaPeaje.CuotaIva, FacturaPeaje.Total, FacturaPeaje.EmpCualificadoPeaje, FacturaPeaje.CliCualificadoPeaje, FacturaPeaje.TextoReacP1, FacturaPeaje.TextoReacP2, " & " FacturaPeaje.TextoReacP3 , FacturaPeaje.TextoReacP4, FacturaPeaje.TextoReacP5, FacturaPeaje.TextoReacP6, FacturaPeaje.ImporteReacP1, FacturaPeaje.ImporteReacP2, FacturaPeaje.ImporteReacP3, FacturaPeaje.ImporteReacP4, " & " FacturaPeaje.ImporteReacP5 , FacturaPeaje.ImporteReacP6, FacturaPeaje.CuotaIE, " & " FacturaPeaje.DtoPotencia, FacturaPeaje.DifTarifaAcceso, " & " FacturaPeaje.LecturaP1Ant, FacturaPeaje.LecturaP2Ant, FacturaPeaje.LecturaP3Ant, FacturaPeaje.LecturaP4Ant, FacturaPeaje.LecturaP5Ant, FacturaPeaje.LecturaP6Ant, FacturaPeaje.LecturaP1Act, FacturaPeaje.LecturaP2Act, FacturaPeaje.LecturaP3Act, FacturaPeaje.LecturaP4Act, FacturaPeaje.LecturaP5Act, FacturaPeaje.LecturaP6Act, FacturaPeaje.LecturaReacP1Ant, FacturaPeaje.LecturaReacP2Ant, FacturaPeaje.LecturaReacP3Ant, FacturaPeaje.LecturaReacP4Ant, FacturaPeaje.LecturaReacP5Ant, FacturaPeaje.LecturaReacP6Ant, FacturaPeaje.LecturaReacP1Act, FacturaPeaje.LecturaReacP2Act, FacturaPeaje.LecturaReacP3Act, FacturaPeaje.LecturaReacP4Act, FacturaPeaje.LecturaReacP5Act, FacturaPeaje.LecturaReacP6Act, " & " FacturaPeaje.ConsumoReacP1, FacturaPeaje.ConsumoReacP2, FacturaPeaje.ConsumoReacP3, FacturaPeaje.ConsumoReacP4, FacturaPeaje.ConsumoReacP5, FacturaPeaje.ConsumoReacP6, FacturaPeaje.TotConsumoReacP1, FacturaPeaje.TotConsumoReacP2, FacturaPeaje.TotConsumoReacP3, FacturaPeaje.TotConsumoReacP4, FacturaPeaje.TotConsumoReacP5, FacturaPeaje.TotConsumoReacP6, isnull(ReciboGrafico.nombreCalle,'') + '  ' + isnull(ReciboGrafico.NumDomicilio,'') + ' ' + isnull(ReciboGrafico.extnumerodomici1,'') + ' ' + isnull(ReciboGrafico.AmpExtension1,'')  AS Ndomicilio1, isnull(ReciboGrafico.Domicilio2,'') + '  ' + isnull(ReciboGrafico.Num2Domicilio,'') + ' ' + isnull(ReciboGrafico.extnumerodomici2,'') + ' ' + isnull(ReciboGrafico.AmpExtension2,'') AS Ndomicilio2,Abonados.ReferenciaCatastral, " & " FacturaPeaje.ActExtraP1,FacturaPeaje.ActExtraP2,FacturaPeaje.ActExtraP3,FacturaPeaje.ActExtraP4,FacturaPeaje.ActExtraP5,FacturaPeaje.ActExtraP6,FacturaPeaje.ReacExtraP1,FacturaPeaje.ReacExtraP2,FacturaPeaje.ReacExtraP3,FacturaPeaje.ReacExtraP4,FacturaPeaje.ReacExtraP5,FacturaPeaje.ReacExtraP6,FacturaPeaje.ExtraTotalActiva,FacturaPeaje.ExtraTotalReactiva,FacturaPeaje.TextoExtraActiva,FacturaPeaje.TextoExtraReactiva, "


        ' TextoExtra2 and ImporteExtra carry no table prefix, so they must resolve to exactly one
        ' joined table or the CREATE VIEW fails with an ambiguous column error.
        sql = sql & " ReciboGrafico.Mes1, ReciboGrafico.Mes2, ReciboGrafico.Mes3, ReciboGrafico.Mes4, ReciboGrafico.Mes5, ReciboGrafico.Mes6, ReciboGrafico.An1, ReciboGrafico.An2, ReciboGrafico.An3, ReciboGrafico.An4, ReciboGrafico.An5, ReciboGrafico.An6, ReciboGrafico.Con1, ReciboGrafico.Con2, ReciboGrafico.Con3, ReciboGrafico.Con4, ReciboGrafico.Con5, ReciboGrafico.Con6, ReciboGrafico.SeñalAnterior, ReciboGrafico.SeñalActual, ReciboGrafico.NIFEmisora, ReciboGrafico.Sufijo, ReciboGrafico.Referencia, ReciboGrafico.Identi, ReciboGrafico.[Energia-Cal], [ORDEN LIBRETAS].numlibreta, [ORDEN LIBRETAS].numorden, ReciboGrafico.[e-dia], Abonados.OrdenFacturacion, ReciboGrafico.ConceptoAdicional, ReciboGrafico.ImporteAdicional, TextoExtra2, ImporteExtra, "
        ' Orden1, Orden2 and Orden3 are constant columns (0, empty nvarchar(100), 0), so every row
        ' of the view has the same value in them.
        sql = sql & " FacturaPeaje.TextoDtoPotP1,FacturaPeaje.TextoDtoPotP2,FacturaPeaje.TextoDtoPotP3,FacturaPeaje.TextoDtoPotP4,FacturaPeaje.TextoDtoPotP5,FacturaPeaje.TextoDtoPotP6,FacturaPeaje.ImporteDtoPotP1,FacturaPeaje.ImporteDtoPotP2,FacturaPeaje.ImporteDtoPotP3,FacturaPeaje.ImporteDtoPotP4,FacturaPeaje.ImporteDtoPotP5,FacturaPeaje.ImporteDtoPotP6, FacturaPeaje.TextoDtoEnerP1,FacturaPeaje.TextoDtoEnerP2,FacturaPeaje.TextoDtoEnerP3,FacturaPeaje.TextoDtoEnerP4,FacturaPeaje.TextoDtoEnerP5,FacturaPeaje.TextoDtoEnerP6,FacturaPeaje.ImporteDtoEnerP1,FacturaPeaje.ImporteDtoEnerP2,FacturaPeaje.ImporteDtoEnerP3,FacturaPeaje.ImporteDtoEnerP4,FacturaPeaje.ImporteDtoEnerP5,FacturaPeaje.ImporteDtoEnerP6,Abonados.FechaAltaComer,Abonados.VencimientoContrato, " & " FacturaPeajeLineas.Linea, FacturaPeajeLineas.CodigoBiblioteca, FacturaPeajeLineas.Descripcion, FacturaPeajeLineas.Cantidad, FacturaPeajeLineas.PrecioUnitario, FacturaPeajeLineas.Importe as ImporteLinea,RecibosCaja.situacion_efecto  ,ReciboGrafico.Base1,ReciboGrafico.Base2,ReciboGrafico.Iva1,ReciboGrafico.Iva2,ReciboGrafico.Cuota1,ReciboGrafico.Cuota2,ReciboGrafico.Mes7,ReciboGrafico.Mes8,ReciboGrafico.Mes9,ReciboGrafico.Mes10,ReciboGrafico.Mes11,ReciboGrafico.Mes12,ReciboGrafico.An7,ReciboGrafico.An8,ReciboGrafico.An9,ReciboGrafico.An10,ReciboGrafico.An11,ReciboGrafico.An12,ReciboGrafico.Con7,ReciboGrafico.Con8,ReciboGrafico.Con9,ReciboGrafico.Con10,ReciboGrafico.Con11,ReciboGrafico.Con12,Abonados.NombreAbonado as Abo_NombreAbonado,Abonados.NombreTitular as Abo_NombreTitular,ReciboGrafico.NombreFactu as Abo_NombreFactu,Abonados.NombreEnvio as Abo_NombreEnvio,Abonados.NombrePagador as Abo_NombrePagador,Abonados.nif as Abo_Nif,ReciboGrafico.DNIFactu as Abo_DNIFactu,Abonados.DNIEnvio as Abo_DNIEnvio,Abonados.DNIPagador as Abo_DniPagador,EmpresasDistribuidoras.TelefonoAverias,ReciboGrafico.BOE2012Texto42011,ReciboGrafico.BOE2012Texto12012,ReciboGrafico.BOE2012TextoTotal,ReciboGrafico.BOE2012Consumo42011, ReciboGrafico.BOE2012Consumo12012,ReciboGrafico.BOE2012ConsumoTotal,ReciboGrafico.BOE2012Importe42011,ReciboGrafico.BOE2012Importe12012,ReciboGrafico.BOE2012ImporteTotal   ,ReciboGrafico.BOE2012TextoAbril,ReciboGrafico.BOE2012ConsumoAbril,ReciboGrafico.BOE2012ImporteAbril, FacturaPeaje.TextoEnerAccesoP1, FacturaPeaje.TextoEnerAccesoP2, FacturaPeaje.TextoEnerAccesoP3, FacturaPeaje.TextoEnerAccesoP4, FacturaPeaje.TextoEnerAccesoP5, FacturaPeaje.TextoEnerAccesoP6, FacturaPeaje.ImporteEnerAccesoP1, FacturaPeaje.ImporteEnerAccesoP2, FacturaPeaje.ImporteEnerAccesoP3, FacturaPeaje.ImporteEnerAccesoP4, FacturaPeaje.ImporteEnerAccesoP5, FacturaPeaje.ImporteEnerAccesoP6, FacturaPeaje.PrecioEnerAccesoP1, FacturaPeaje.PrecioEnerAccesoP2, FacturaPeaje.PrecioEnerAccesoP3, FacturaPeaje.PrecioEnerAccesoP4, FacturaPeaje.PrecioEnerAccesoP5, FacturaPeaje.PrecioEnerAccesoP6, " & " FacturaPeaje.PrecioPotP1, FacturaPeaje.PrecioPotP2, FacturaPeaje.PrecioPotP3, FacturaPeaje.PrecioPotP4, FacturaPeaje.PrecioPotP5, FacturaPeaje.PrecioPotP6, FacturaPeaje.PrecioEnerP1, FacturaPeaje.PrecioEnerP2, FacturaPeaje.PrecioEnerP3, FacturaPeaje.PrecioEnerP4, FacturaPeaje.PrecioEnerP5, FacturaPeaje.PrecioEnerP6, " & " FacturaPeaje.PotFactP1, FacturaPeaje.PotFactP2, FacturaPeaje.PotFactP3, FacturaPeaje.PotFactP4, FacturaPeaje.PotFactP5, FacturaPeaje.PotFactP6, ReciboGrafico.FechaVencimiento, ReciboGrafico.TextoNoche, FacturaPeaje.TextoPotAccesoP1,FacturaPeaje.TextoPotAccesoP2,FacturaPeaje.TextoPotAccesoP3,FacturaPeaje.TextoPotAccesoP4,FacturaPeaje.TextoPotAccesoP5,FacturaPeaje.TextoPotAccesoP6,FacturaPeaje.ImportePotAccesoP1,FacturaPeaje.ImportePotAccesoP2,FacturaPeaje.ImportePotAccesoP3, " & " FacturaPeaje.ImportePotAccesoP4, FacturaPeaje.ImportePotAccesoP5, FacturaPeaje.ImportePotAccesoP6, FacturaPeaje.PrecioPotAccesoP1, FacturaPeaje.PrecioPotAccesoP2, FacturaPeaje.PrecioPotAccesoP3, FacturaPeaje.PrecioPotAccesoP4, FacturaPeaje.PrecioPotAccesoP5, FacturaPeaje.PrecioPotAccesoP6, " & " EmpresasDistribuidoras.TelefonoSeguridad ,ReciboGrafico.NombreTitular, ReciboGrafico.DireccionTitular as DireccionCompletaTitular, ReciboGrafico.CodPostalTitular, ReciboGrafico.CiudadTitular, ReciboGrafico.TextoBOEATR, " & " Abonados.Observaciones,Abonados.Dictamen,ReciboGrafico.AnulaaFra,ReciboGrafico.AnuladaPorFra,Abonados.ReferenciaExt1," & "Tablafpago.[fpa-text] as TextoFPago, " & " ReciboGrafico.Mes13,ReciboGrafico.Mes14,ReciboGrafico.An13,ReciboGrafico.An14,ReciboGrafico.Con13,ReciboGrafico.Con14,ReciboGrafico.TipoFacturaBOE,ReciboGrafico.Telegestion,ReciboGrafico.FechaCargo,ReciboGrafico.NombreTarifaPeaje, " & " ReciboGrafico.CodigoTarifaPeaje,ReciboGrafico.TextoPotPrecio1,ReciboGrafico.TextoPotPrecio2,ReciboGrafico.ImportePotPrecio1,ReciboGrafico.ImportePotPrecio2,EmpresasDistribuidoras.Nombre as NombreEmpresaDistribuidora,ReciboGrafico.TextoPeajePotPrecio1,ReciboGrafico.TextoPeajePotPrecio2,ReciboGrafico.ImportePeajePotPrecio1,ReciboGrafico.ImportePeajePotPrecio2,FacturaPeaje.ConsumoElevadoP1,FacturaPeaje.ConsumoElevadoP2,FacturaPeaje.ConsumoElevadoP3,FacturaPeaje.ConsumoElevadoP4,FacturaPeaje.ConsumoElevadoP5,FacturaPeaje.ConsumoElevadoP6,FacturaPeaje.TextoEnergiaConstanteP1,FacturaPeaje.TextoEnergiaConstanteP2,FacturaPeaje.TextoEnergiaConstanteP3,FacturaPeaje.TextoEnergiaConstanteP4,FacturaPeaje.TextoEnergiaConstanteP5,FacturaPeaje.TextoEnergiaConstanteP6,FacturaPeaje.ImporteEnergiaConstanteP1,FacturaPeaje.ImporteEnergiaConstanteP2,FacturaPeaje.ImporteEnergiaConstanteP3,FacturaPeaje.ImporteEnergiaConstanteP4,FacturaPeaje.ImporteEnergiaConstanteP5,FacturaPeaje.ImporteEnergiaConstanteP6, " & " FacturaPeaje.IndexadoGrupo, FacturaPeaje.IndexadoTexto, FacturaPeaje.IndexadoImporte,FacturaPeaje.ImporteEnergiaRenovacionP1,FacturaPeaje.ImporteEnergiaRenovacionP2,FacturaPeaje.ImporteEnergiaRenovacionP3,FacturaPeaje.ImporteEnergiaRenovacionP4,FacturaPeaje.ImporteEnergiaRenovacionP5,FacturaPeaje.ImporteEnergiaRenovacionP6,FacturaPeaje.ImportePotenciaRenovacionP1,FacturaPeaje.ImportePotenciaRenovacionP2,FacturaPeaje.ImportePotenciaRenovacionP3,FacturaPeaje.ImportePotenciaRenovacionP4,FacturaPeaje.ImportePotenciaRenovacionP5,FacturaPeaje.ImportePotenciaRenovacionP6, " & " EmpresasDistribuidoras.Propia,ReclamacionesFacturasTextos.Conserjeria,ReclamacionesFacturasTextos.Comunidad,ReclamacionesFacturasTextos.Telefono,ReclamacionesFacturasTextos.PaginaWeb,ReclamacionesFacturasTextos.EntidadAlternativa,ReclamacionesFacturasTextos.TelefonoEA, " & " ReciboGrafico.CargoIndexadoPotencia,ReciboGrafico.CargoIndexadoEnergia,ReciboGrafico.PrecioIndexadoP1,ReciboGrafico.PrecioIndexadoP2,ReciboGrafico.PrecioIndexadoP3, " & " " & " 0  as Orden1,convert(nvarchar(100),'') as Orden2,0  as Orden3,FacturaElectronicatextos.OficinaContable,FacturaElectronicatextos.OficinaContableAbreviado,FacturaElectronicatextos.OrganosGestor,FacturaElectronicatextos.OrganosGestorAbreviado,FacturaElectronicatextos.UnidadTramitadora,FacturaElectronicatextos.UnidadTramitadoraAbreviado, Abonados.TalqReac as CodAlquiler, TablaIvaEmp.TipoIva "

        ' FacturaPeajeLineas is joined per line, so the view returns one row per invoice line with
        ' the header columns repeated. The complaint texts use the billing province when
        ' Abonados.dnifactu is non-empty and the holder's province otherwise, and take the lowest
        ' codigoreclamacion for that province.
        sql = sql & " From ((((ReciboGrafico LEFT Join FacturaPeaje on (ReciboGrafico.empresa = FacturaPeaje.empresa) and (ReciboGrafico.añolectura = FacturaPeaje.año) and (ReciboGrafico.bimlectura = FacturaPeaje.mes) and (ReciboGrafico.codAbonado = FacturaPeaje.codabonado) and (ReciboGrafico.NumFactura = FacturaPeaje.NumFactura)) LEFT JOIN Abonados on FacturaPeaje.Empresa=Abonados.Empresa and FacturaPeaje.CodAbonado=Abonados.CodAbonado) left join FacturaElectronicatextos on Abonados.empresa=FacturaElectronicatextos.empresa and Abonados.FacturaElectronicaManual=FacturaElectronicatextos.Codigo LEFT JOIN FacturaPeajeLineas on FacturaPeaje.Empresa=FacturaPeajeLineas.Empresa and FacturaPeaje.Año=FActuraPeajeLineas.Año and FacturaPeaje.Mes=FActuraPeajeLineas.Mes and FacturaPeaje.CodAbonado=FActuraPeajeLineas.CodAbonado and FacturaPeaje.NumFactura=FActuraPeajeLineas.NumFactura) left join RecibosCaja on ReciboGrafico.empresa=RecibosCaja.codigo_empresa and ReciboGrafico.CodAbonado=RecibosCaja.codigo_cliente and ReciboGrafico.NumFactura=RecibosCaja.Numero_Recibo LEFT JOIN [ORDEN LIBRETAS] ON ReciboGrafico.Empresa = [ORDEN LIBRETAS].empresa AND ReciboGrafico.CodAbonado = [ORDEN LIBRETAS].codabonado) left join EmpresasDistribuidoras on FacturaPeaje.empresa=EmpresasDistribuidoras.empresa and FacturaPeaje.EmpCualificadoPeaje=EmpresasDistribuidoras.codigo LEFT JOIN Tablafpago ON ReciboGrafico.[ENERGIA-CAL] = Tablafpago.[fpa-cod] AND ReciboGrafico.Empresa = Tablafpago.[fpa-emp] left join ReclamacionesFacturasProvincias on Abonados.empresa=ReclamacionesFacturasProvincias.empresa and (case isnull(Abonados.dnifactu,'') when '' then Abonados.ProvinciaTitular else Abonados.ProvinciaFactu end)=ReclamacionesFacturasProvincias.Provincia left join ReclamacionesFacturasTextos on ReclamacionesFacturasProvincias.empresa=ReclamacionesFacturasTextos.empresa and ReclamacionesFacturasTextos.Codigo =(Select min(codigoreclamacion) from ReclamacionesFacturasProvincias as R1 where Abonados.empresa=R1.empresa and (case isnull(Abonados.dnifactu,'') when '' then ProvinciaTitular else Abonados.ProvinciaFactu end)=R1.Provincia) left join TablaIvaEmp on Abonados.empresa=TablaIvaEmp.[iva-emp] and Abonados.TipoIva=TablaIvaEmp.[iva-cla] "


        ' The company, client and invoice numbers are inserted into the text as literals, because
        ' a view definition cannot hold command parameters.
        sql = sql & " WHERE ReciboGrafico.empresa= " & CodigoEmpresa & " and ReciboGrafico.CodAbonado=" & NumAbo & " and ReciboGrafico.NumFactura=" & NumFac & " "
        ' The view stores the single-invoice query so the report data can be read back afterwards
        ' with a plain SELECT *.
        CmdVistas.CommandText = "CREATE VIEW " & VistaUsuario & " AS " & sql & ""
        If db.State <> ConnectionState.Open Then
            db.Open()
        End If
        ' A timeout of 0 lets the command wait with no time limit.
        CmdVistas.CommandTimeout = 0
        ' If creation fails, salir logs it and resumes, and the SELECT below then fails against
        ' the missing view and is logged as well.
        CmdVistas.ExecuteNonQuery()
        ' Shows every error trapped so far and stops before any data is bound, closing the
        ' template first if one was loaded.
        If hayerror Then
            MessageBox.Show(mensaje, "Welnerio")
            ' In a single-line If, statements joined by a colon all belong to the Then part, so
            ' Dispose runs only when rp is not Nothing.
            If rp IsNot Nothing Then rp.Close() : rp.Dispose()
            Exit Sub
        End If

        ' Reads the whole view, one row per invoice line, into dtRecibo.
        cmd = New SqlClient.SqlCommand("SELECT * FROM " & VistaUsuario, db)
        dr = New SqlClient.SqlDataAdapter(cmd)
        dtRecibo = New DataTable
        dr.Fill(dtRecibo)
        ' EMPRESA and TEXTOFACTURA are read in full with no filter, so every row of both tables
        ' goes to the report.
        cmd1 = New SqlClient.SqlCommand("SELECT * FROM EMPRESA", db)
        dr1 = New SqlClient.SqlDataAdapter(cmd1)
        db1 = New DataTable
        dr1.Fill(db1)

        Dim cmd2 As New SqlClient.SqlCommand("SELECT * FROM TEXTOFACTURA", db)
        Dim dr2 As New SqlClient.SqlDataAdapter(cmd2)
        Dim db2 As New DataTable
        dr2.Fill(db2)


        ' Tables are bound by position, so each template must list its tables in this order:
        ' invoice view, EMPRESA, TEXTOFACTURA.
        rp.Database.Tables(0).SetDataSource(dtRecibo)
        rp.Database.Tables(1).SetDataSource(db1)
        rp.Database.Tables(2).SetDataSource(db2)


        ' The formula text is a Crystal string literal, hence the inner single quotes: 'S' when
        ' optCon is checked, 'N' otherwise.
        If optCon.Checked = True Then
            rp.DataDefinition.FormulaFields("CON").Text = "'S'"
        Else
            rp.DataDefinition.FormulaFields("CON").Text = "'N'"
        End If
        'TIPO

        rp.DataDefinition.FormulaFields("TIPO").Text = ""
        ' Keeps the report the viewer showed before, so it can be released once the new one is
        ' attached.
        Dim rpAnterior As CrystalDecisions.CrystalReports.Engine.ReportDocument = TryCast(crv.ReportSource, CrystalDecisions.CrystalReports.Engine.ReportDocument)
        crv.ReportSource = rp
        ' The identity check stops the report just assigned from being closed when the viewer
        ' already held the same instance.
        If rpAnterior IsNot Nothing AndAlso rpAnterior IsNot rp Then
            rpAnterior.Close()
            rpAnterior.Dispose()
        End If
        ' Docking to fill and bringing the viewer to the front puts it over the progress panel.
        crv.Dock = DockStyle.Fill
        crv.BringToFront()
        crv.Visible = True


        ' Reports errors trapped after the view step; the report stays shown in the viewer.
        If hayerror Then MessageBox.Show(mensaje, "Welnerio")
        ' Needed so the normal path does not fall into the error handler below.
        Exit Sub
salir:
        hayerror = True
        ErrorActual = True

        ' Adds one line per error, e.g. "Cliente: 15, Factura:203. " followed by Err.Description,
        ' using the values stored before the database work.
        mensaje = mensaje & "Cliente: " & ClienteActual & ", Factura:" & FactuActual & ". " & Err.Description & vbNewLine
        ' Goes back to the statement after the one that raised the error, so a single failure
        ' never ends the handler by itself.
        Resume Next

    End Sub

End Class
