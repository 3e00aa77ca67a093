Imports System.ComponentModel.BackgroundWorker
Imports System.ComponentModel
Imports Ionic.Zip
Imports System.Text

Public Class frmGenerarFicherosSIPS_V2
    ''' <summary>
    ''' Output tables filled by the workers and read by their completed handlers. tabla and
    ''' tablaConsumos are created only after the main query has returned, and the DoWork Catch
    ''' blocks set them to Nothing, which the completed handlers read as "write no file".
    ''' </summary>
    Private tabla, tablaConsumos, tablaLOPD As DataTable
    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses below bind to whichever worker instance is
    ''' stored here. Each click assigns a new BackgroundWorker, and VB then moves the DoWork,
    ''' ProgressChanged and RunWorkerCompleted handlers onto that new instance.
    ''' </summary>
    Friend WithEvents bgDatos As BackgroundWorker
    Friend WithEvents bgConsumos As BackgroundWorker
    Friend WithEvents bgLOPD As BackgroundWorker
    ''' <summary>
    ''' Chains the two exports. When True, the data completion handler starts the consumption
    ''' worker, and both CSVs are written under the FicherosSIPS subfolder instead of directly under
    ''' AppPath(True). Both buttons reset it to False.
    ''' </summary>
    Private todos As Boolean = False
    ''' <summary>
    ''' Counts rows that stopped the data run. bgDatos_DoWork resets it, and the data completion
    ''' handler uses it to choose between the error message and the success message. The consumption
    ''' run never changes it.
    ''' </summary>
    Private Errores As Integer = 0
    ''' <summary>
    ''' Full paths of the last CSV files written. The completed handlers set them, and
    ''' comprimirFicherosYenviar adds them to the zip.
    ''' </summary>
    Private ficheroDatos As String = ""
    Private ficheroConsumos As String = ""
    Private ficheroLOPD As String = ""
    ''' <summary>
    ''' Distributor code used as the zip file name prefix. For example, "0012" gives
    ''' "0012_CNMC.zip".
    ''' </summary>
    Private codempresa As String = ""
    ''' <summary>
    ''' Base FTP folder and login used by subirFichero. comprimirFicherosYenviar builds the target
    ''' by appending "/" and the zip name to this base.
    ''' </summary>
    Private FTP As String = "ftp://sipsfiles.example/xls"
    Private UserFTP As String = "<ftp-user>"
    Private PassFTP As String = "<ftp-password>"

    Private Sub Salir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Salir.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' The progress panel starts hidden. Each button shows it, and a completed handler hides it
    ''' again only once both spinner controls are hidden.
    ''' </summary>
    Private Sub frmGenerarFicheroSIPS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            pnlProgreso.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Reads the portalsige flag of the current company. The result is True only when the stored
    ''' value is exactly "1" as text. A missing company row, any other value, or a database error
    ''' gives False.
    ''' </summary>
    Private Function tienePortalSige() As Boolean
        Try
            Dim ssql As String
            ssql = "select portalsige from empresa where codigoempresa=@empresa"
            Dim comando As New SqlClient.SqlCommand(ssql, db)
            comando.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            Dim adapter1 As New SqlClient.SqlDataAdapter(comando)
            Dim tabla1 As New DataTable
            adapter1.Fill(tabla1)
            If tabla1.Rows.Count > 0 Then
                If tabla1.Rows(0)("portalsige").ToString <> "1" Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Starts only the data export. It asks for confirmation, prepares the progress panel and
    ''' launches a new bgDatos worker whose DoWork builds tabla.
    ''' </summary>
    Private Sub btnDatos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDatos.Click
        Try
            If MessageBox.Show("¿Desea crear ahora el fichero de Datos?", "Welnerio", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then
                Exit Sub
            End If
            todos = False
            ' When the panel is hidden, no export is shown as running, so the consumption label is
            ' cleared to remove any text left from an earlier run. If the panel is already
            ' visible, the consumption status that is still live is kept.
            If pnlProgreso.Visible = False Then
                lblInfoConsumos.Text = ""
            End If
            pnlProgreso.Visible = True
            lblInfoDatos.Text = "... Obteniendo información ..."
            cargandoDatos.Visible = True
            lblInfoDatos.Visible = True
            bgDatos = New BackgroundWorker()
            bgDatos.WorkerReportsProgress = True
            bgDatos.RunWorkerAsync()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Maps a power value given as text to a two-digit class by upper bounds. Up to 15 gives "05",
    ''' up to 50 gives "04", up to 450 gives "03", up to 10000 gives "02", and anything above gives
    ''' "01". For example, "20" gives "04" and "500" gives "02". Empty text counts as 0 and gives
    ''' "05".
    ''' </summary>
    Private Function getClasificacion(ByVal potencia As String) As String
        ' If Double.Parse fails, the handler shows the error and resumes at the next statement.
        ' valor then keeps its default of 0, so unparsable text also produces "05".
        On Error GoTo L0
        Dim valor As Double
        If potencia <> "" Then
            valor = Double.Parse(potencia)
        Else
            valor = 0
        End If
        Dim clasificacion As String = ""

        ' Each test runs only when the earlier bound has failed, so a value of exactly 15 falls in
        ' "05" and exactly 50 in "04".
        If valor <= 15 Then
            clasificacion = "05"
        Else
            If valor <= 50 Then
                clasificacion = "04"
            Else
                If valor <= 450 Then
                    clasificacion = "03"
                Else
                    If valor <= 10000 Then
                        clasificacion = "02"
                    Else
                        clasificacion = "01"
                    End If
                End If
            End If
        End If
        getClasificacion = clasificacion
        Exit Function
L0:     MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Returns the date, as yyyy-MM-dd, of the customer's most recent change-agenda entry whose
    ''' state has key 'CE'. The result goes into fechaUltimoCambioComercializador. It returns ""
    ''' when there is no such entry or when an error occurs.
    ''' </summary>
    Private Function getFUCC(ByVal abonado As String) As String
        Try
            Dim ssql As String
            ssql = "SELECT max(CambiosCAgenda.Fecha) as UltimoCambio FROM Abonados " & _
                " INNER JOIN CambiosCDatos ON Abonados.empresa = dbo.CambiosCDatos.Empresa AND dbo.Abonados.CodAbonado = dbo.CambiosCDatos.ActualCliente " & _
                " INNER JOIN CambiosCAgenda ON CambiosCDatos.Empresa = CambiosCAgenda.Empresa AND CambiosCDatos.ActualCliente = CambiosCAgenda.ActualCliente AND " & _
                "             CambiosCDatos.Secuencia = CambiosCAgenda.Secuencia " & _
                " INNER JOIN CambiosCEstados ON CambiosCAgenda.Empresa = CambiosCEstados.Empresa AND CambiosCAgenda.Estado = CambiosCEstados.Codigo " & _
                " WHERE (CambiosCEstados.Clave = N'CE') and Abonados.empresa = @empresa and codabonado= @abonado"
            Dim comando As New SqlClient.SqlCommand(ssql, db)
            comando.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            comando.Parameters.AddWithValue("@abonado", abonado)
            Dim adapter1 As New SqlClient.SqlDataAdapter(comando)
            Dim tabla1 As New DataTable
            adapter1.Fill(tabla1)
            ' MAX with no matching rows still returns one row holding NULL. Its text is then
            ' empty, so TryParse fails and "" is returned by the Else branch below.
            If tabla1.Rows.Count = 0 Then
                Return ""
            End If
            Dim fecha As DateTime
            If DateTime.TryParse(tabla1.Rows(0)(0).ToString, fecha) Then
                Return Format(fecha, "yyyy-MM-dd")
            Else
                Return ""
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Reports whether the customer has at least one device row with tipoaparato 1 and claseaparato
    ''' 4 or 5 in contadores. The data export writes the result as 1 or 0 in disponibilidadICP. A
    ''' query error also gives False, so a failure there exports 0 rather than stopping the run.
    ''' </summary>
    Private Function tieneICP(ByVal abonado As String) As Boolean
        Try
            Dim ssql As String
            ssql = "select COUNT(*) from contadores where EMPRESA = @empresa and tipoaparato = 1 and (claseaparato = 4 or claseaparato = 5) and abonado= @abonado "
            Dim comando As New SqlClient.SqlCommand(ssql, db)
            comando.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            comando.Parameters.AddWithValue("@abonado", abonado)
            Dim adapter1 As New SqlClient.SqlDataAdapter(comando)
            Dim tabla1 As New DataTable
            adapter1.Fill(tabla1)
            ' COUNT(*) always returns one row, so the first test only guards an empty result. A
            ' count of 0 means there is no device.
            If tabla1.Rows.Count = 0 OrElse CInt(tabla1.Rows(0)(0)) = 0 Then
                Return False
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Finds this company's distributor code and left-pads it with zeros to four characters, so
    ''' "12" becomes "0012". With one row it takes that row. With several rows it takes the first
    ''' one marked Propia = 'S'. It returns "" when there is no row or no marked row, and
    ''' comprimirFicherosYenviar then asks the user for the code.
    ''' </summary>
    Private Function getCodEmpresa() As String
        Try
            Dim ssql As String
            ssql = "select * from empresasDistribuidoras where EMPRESA = @empresa "
            Dim comando As New SqlClient.SqlCommand(ssql, db)
            comando.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            Dim adapter1 As New SqlClient.SqlDataAdapter(comando)
            Dim tabla1 As New DataTable
            adapter1.Fill(tabla1)
            If tabla1.Rows.Count = 0 Then
                Return ""
            End If
            If tabla1.Rows.Count = 1 Then
                Return tabla1.Rows(0)("Codigo").ToString.PadLeft(4, "0")
            Else
                ' DataTable.Select filters the rows already loaded in memory, so no second query
                ' is sent to the database.
                Dim rows() As DataRow = tabla1.Select("Propia = 'S'")
                If rows.Count > 0 Then
                    Return rows(0)("Codigo").ToString.PadLeft(4, "0")
                Else
                    Return ""
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Starts only the consumption export. It follows the same steps as the data button but uses
    ''' bgConsumos, its label and its spinner.
    ''' </summary>
    Private Sub btnConsumos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConsumos.Click
        Try
            If MessageBox.Show("¿Desea crear ahora el fichero de Consumos?", "Welnerio", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then
                Exit Sub
            End If
            todos = False
            ' Clears the data label only when no export is shown as running, so a data run that is
            ' still in progress keeps its status text.
            If pnlProgreso.Visible = False Then
                lblInfoDatos.Text = ""
            End If
            pnlProgreso.Visible = True
            lblInfoConsumos.Text = "... Obteniendo información ..."
            cargandoConsumos.Visible = True
            lblInfoConsumos.Visible = True
            bgConsumos = New BackgroundWorker()
            bgConsumos.WorkerReportsProgress = True
            bgConsumos.RunWorkerAsync()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. It reads every active customer of the company with one large
    ''' joined query, then turns each row into one row of tabla with the output codes. Per-row
    ''' lookups (tieneICP, getFUCC) send further queries for each customer. Progress is reported per
    ''' row so the label can show "row n of total".
    ''' </summary>
    Private Sub bgDatos_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgDatos.DoWork
        Try
            Errores = 0
            Dim filAutorizacion As String = ""
            ' With the checkbox unchecked, customers whose AutorizacionWeb is 'N' are left out. A
            ' NULL value counts as '' and is therefore kept.
            If chkAutorizacion.Checked = False Then filAutorizacion = " and isnull(Abonados.AutorizacionWeb,'')<>'N' "
            Dim ssql As String

            ssql = "Select distinct " &
                    "EmpresasDistribuidoras.codigo as distribuidora," &
                    "emppeaje as comercializadora," &
                    "Abonados.TipoAutoconsumo," &
                    "left(Ciudades.codigoIne,5) as codigoIne," &
                    "Empresa.NombreEmpresa as NombreDistribuidora," &
                    "Abonados.CUPS," &
                    "Abonados.CNAE," &
                    "left(Abonados.temporada,1) as TEMPORADA," &
                    "CodigoOficial," &
                    "Abonados.FechafinalObras," &
                    "left(Abonados.periodofacturacion,1) AS PeriodoFacturacion," &
                    "Abonados.Distripostal," &
                    "(Abonados.Distripostal/1000) as codigoProvinciaPS," &
                    "(isnull(Domicilios.NombreCalle, '') + ' ' + isnull(convert(nvarchar(10), Abonados.NumDomicilio), '') + ' ' + " &
                        "isnull(Abonados.ExtNumeroDomici1, '') + ' ' + isnull(Abonados.AmpExtension1, '')) as direccionPS ," &
                    "Ciudades.[texto-ciudad] as poblacion," &
                    "Abonados.fechaalta," &
                    "tar.Descripcion as tarifa, " &
                    "TensionSuministro.Descripcion as tension," &
                    "(Abonados.PotenciaMaxima*1000) as potenciaMaxima," &
                    "ClientesSinICP.Cliente as ClienteSinIcp," &
                    "Abonados.pckw_ab," &
                    "isnull(Abonados.AcFactura,0) as AcFactura,(extension.derechosExtension*1000) as derechosExtension,(acceso.derechosAcceso*1000) as derechosAcceso," &
                    "propiedades.Descripcion as propiedadEquipo,propiedadesICP.Descripcion as propiedadICP," &
                    "talqreac, viviendahabitual, " &
                    "convert(nvarchar(20),Abonados.Pot1 * 1000) as P1," &
                    "convert(nvarchar(20),Abonados.Pot2*1000) as P2," &
                    "convert(nvarchar(20),Abonados.Pot3*1000) as P3," &
                    "convert(nvarchar(20),Abonados.Pot4*1000) as P4," &
                    "convert(nvarchar(20),Abonados.Pot5*1000) as P5," &
                    "convert(nvarchar(20),Abonados.Pot6*1000) as P6," &
                    "historico.ultimoMovimineto, lectura.fechalectura, isnull(deposito.importe,'') as depositoGarantia, Abonados.NIF, Abonados.Vulnerabilidad, " &
                    " abonados.nombretitular, (isnull(DomiciliosTit.NombreCalle, '') + ' ' + isnull(convert(nvarchar(10), Abonados.NumeroTitular), '') + ' ' + " &
                        " isnull(Abonados.ExtensionTitular, '') + ' ' + isnull(Abonados.AclaradorTitular, '') + ', ' + CiudadesTit.[texto-ciudad] + ' (' + CodigoPostalTitular + ') ' + provinciastit.[prov-nom]) as direccionTitular, abonados.codabonado " &
            " from ((((((((((((((((((Abonados" &
            " left join Empresa on Abonados.Empresa=Empresa.codigoempresa ) " &
            " left join ClientesSinICP on Abonados.empresa=ClientesSinICP.empresa and Abonados.codabonado=ClientesSinICP.Cliente)" &
            " left join Domicilios on Abonados.empresa=Domicilios.empresa and Abonados.Domicilio=Domicilios.Codigo and Abonados.Ciudad=Domicilios.Ciudad ) " &
            " left join Ciudades on Abonados.Empresa=Ciudades.Empresa and Abonados.Ciudad=Ciudades.Codigo )" &
            " left join Domicilios as DomiciliosTit on Abonados.empresa=DomiciliosTit.empresa and Abonados.CalleTitular=DomiciliosTit.Codigo and Abonados.PoblacionTitular=DomiciliosTit.Ciudad )" &
            " left join Ciudades as CiudadesTit on Abonados.Empresa=CiudadesTit.Empresa and Abonados.PoblacionTitular=CiudadesTit.Codigo and Abonados.ProvinciaTitular = CiudadesTit.Provincia)" &
            " left join tablaprovincias as provinciasTit on Abonados.empresa = provinciastit.[prov-emp] and Abonados.ProvinciaTitular = provinciastit.[prov-cod] )" &
            " left join EstructuraTarifasPeajes tar on Abonados.Empresa=tar.empresa and Abonados.TarifaPeaje=tar.Tarifa ) " &
            " left join TensionSuministro on Abonados.empresa=TensionSuministro.Empresa and Abonados.Tensión=TensionSuministro.Codigo)" &
            " left join contadores on Abonados.empresa = Contadores.EMPRESA and abonados.empresa - abonados.empresa +1 = Contadores.tipoaparato and abonados.empresa - abonados.empresa +1 = contadores.claseaparato and contadores.abonado = Abonados.CodAbonado)" &
            " left join situacionestelegestion on contadores.situacionTG = situacionestelegestion.codigo)" &
            " left join propiedades on abonados.empresa = propiedades.empresa and contadores.propiedad = propiedades.codigo)" &
            " left join contadores as contadoresICP on Abonados.empresa = contadoresICP.EMPRESA and abonados.empresa - abonados.empresa +1 = contadoresICP.tipoaparato and abonados.empresa - abonados.empresa +4 = contadoresICP.claseaparato and contadoresICP.abonado = Abonados.CodAbonado)" &
            " left join propiedades as propiedadesICP on abonados.empresa = propiedadesICP.empresa and contadoresICP.propiedad = propiedadesICP.codigo)" &
            " left join EmpresasDistribuidoras on empresa.Oficio = EmpresasDistribuidoras.Entidad " &
            " left join (select MAX(fechalectura) as fechalectura, codabonado, empresa from lecturas group by codabonado, empresa) as lectura on LECTURA.Empresa = Abonados.empresa and lectura.codabonado = Abonados.codabonado)" &
            " left join (select Empresa, cliente, SUM(importeCliente) as importe" &
            " from DerechosMovimientos " &
            " where tipo + '-' + concepto in (select tipo + '-' + concepto from DerechosImportes where ClaveImputacion = 'DEP')" &
            " group by empresa, cliente) as deposito on Abonados.empresa = deposito.Empresa and Abonados.CodAbonado = deposito.cliente)" &
            " left join (select Empresa, cliente, SUM(potencia) as derechosExtension" &
            " from DerechosMovimientos " &
            " where tipo + '-' + concepto in (select tipo + '-' + concepto from DerechosImportes where ClaveImputacion = 'EXT')" &
            " group by empresa, cliente) as extension on Abonados.empresa = extension.Empresa and Abonados.CodAbonado = extension.cliente)" &
            " left join (select Empresa, cliente, SUM(potencia) as derechosAcceso" &
            " from DerechosMovimientos " &
            " where tipo + '-' + concepto in (select tipo + '-' + concepto from DerechosImportes where ClaveImputacion = 'ACC')" &
            " group by empresa, cliente) as acceso on Abonados.empresa = acceso.Empresa and Abonados.CodAbonado = acceso.cliente)" &
            " left join (select MAX(fechatraspaso) ultimoMovimineto, CodAbonado, empresa from [ABONADOS HISTORICO] as historico group by empresa, CodAbonado) as historico on Abonados.empresa = historico.empresa and Abonados.CodAbonado = historico.codabonado " &
            " where abonados.empresa=@empresa" &
            " and (Abonados.ApliMax<>'A' and Abonados.ApliMax<>'T' and Abonados.ApliMax<>'I' AND Abonados.ApliMax <> 'R' ) and isnull(Abonados.Condabo,'')<>'Baja' " & filAutorizacion &
            " order by Abonados.CUPS "

            Dim comando As New SqlClient.SqlCommand(ssql, db)
            comando.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            ' A timeout of 0 lets the query run with no time limit, because the query is large and
            ' is run once for the whole company.
            comando.CommandTimeout = 0
            Dim adapter1 As New SqlClient.SqlDataAdapter(comando)
            Dim tabla1 As New DataTable
            adapter1.Fill(tabla1)
            ' tabla is only created once the query has returned. If Fill or a row throws, the
            ' Catch sets tabla to Nothing, and the completed handler then writes no file.
            tabla = New DataTable
            ' This column list fixes the set and order of fields in the output table. Columns
            ' given a .NET type convert each value when it is assigned, so text that cannot be
            ' converted there throws and sends the run to the Catch.
            tabla.Columns.Add("codigoEmpresaEmisora")
            tabla.Columns.Add("cups")
            tabla.Columns.Add("nombreEmpresaDistribuidora")
            tabla.Columns.Add("codigoPostalPS")
            tabla.Columns.Add("municipioPS")
            tabla.Columns.Add("codigoProvinciaPS")
            tabla.Columns.Add("fechaAltaSuministro")
            tabla.Columns.Add("tarifaEnVigor")
            tabla.Columns.Add("tension")
            tabla.Columns.Add("potenciaMaximaBIEEnW", GetType(System.Double))
            tabla.Columns.Add("potenciaMaximaAPMEnW", GetType(System.Double))
            tabla.Columns.Add("clasificacionPS")
            tabla.Columns.Add("disponibilidadICP", GetType(System.Int32))
            tabla.Columns.Add("tipoPerfilConsumo")
            tabla.Columns.Add("valorDerechosExtensionEnW", GetType(System.Int32))
            tabla.Columns.Add("valorDerechosAccesoEnW", GetType(System.Int32))
            tabla.Columns.Add("propiedadEquipoMedida")
            tabla.Columns.Add("propiedadICP")
            tabla.Columns.Add("potenciasContratadasEnWP1")
            tabla.Columns.Add("potenciasContratadasEnWP2")
            tabla.Columns.Add("potenciasContratadasEnWP3")
            tabla.Columns.Add("potenciasContratadasEnWP4")
            tabla.Columns.Add("potenciasContratadasEnWP5")
            tabla.Columns.Add("potenciasContratadasEnWP6")
            tabla.Columns.Add("fechaUltimoMovimientoContrato")
            tabla.Columns.Add("fechaUltimoCambioComercializador")
            tabla.Columns.Add("fechaLimiteDerechosReconocidos")
            tabla.Columns.Add("fechaUltimaLectura")
            tabla.Columns.Add("importeImpagosEnEuros", GetType(System.Int32))
            tabla.Columns.Add("importeDepositoGarantia")
            tabla.Columns.Add("tipoIdTitular")
            tabla.Columns.Add("esViviendaHabitual")
            tabla.Columns.Add("codigoComercializadora")
            tabla.Columns.Add("codigoTelegestion")
            tabla.Columns.Add("codigoFasesEquipoMedida")
            tabla.Columns.Add("codigoAutoconsumo")
            tabla.Columns.Add("codigoTipoContrato")
            tabla.Columns.Add("codigoPeriodicidadFacturacion")
            tabla.Columns.Add("codigoBIE")
            tabla.Columns.Add("fechaEmisionBIE")
            tabla.Columns.Add("fechaCaducidadBIE")
            tabla.Columns.Add("codigoAPM")
            tabla.Columns.Add("fechaEmisionAPM")
            tabla.Columns.Add("fechaCaducidadAPM")
            tabla.Columns.Add("relacionTransformacionIntensidad")
            tabla.Columns.Add("CNAE")
            tabla.Columns.Add("codigoModoControlPotencia")
            tabla.Columns.Add("potenciaCGPW")
            tabla.Columns.Add("codigoDHEquipoDeMedida")
            tabla.Columns.Add("codigoAccesibilidadContador")
            tabla.Columns.Add("codigoPSContratable")
            tabla.Columns.Add("motivoEstadoNoContratable")
            tabla.Columns.Add("codigoTensionMedida")
            tabla.Columns.Add("codigoClaseExpediente")
            tabla.Columns.Add("codigoMotivoExpediente")
            tabla.Columns.Add("codigoTipoSuministro")
            tabla.Columns.Add("aplicacionBonoSocial")
            ' With no customers, the table keeps only its columns, and the completed handler still
            ' writes a file that has the header but no data rows.
            If tabla1.Rows.Count = 0 Then
                MessageBox.Show("No hay registros que exportar. El fichero se generará vacío.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                Dim cont As Integer = 1
                For Each Fila As DataRow In tabla1.Rows
                    ' ReportProgress passes the 1-based row number as the "percentage" and the
                    ' total as UserState. The progress handler shows them as "Registro n de total"
                    ' rather than as a percent.
                    bgDatos.ReportProgress(cont, tabla1.Rows.Count)
                    Dim fila2 As DataRow = tabla.NewRow
                    ' A customer with no distributor code stops the whole run. The rows already
                    ' added stay in tabla and are still written by the completed handler, which
                    ' shows the error message because Errores is now above 0.
                    If Fila("distribuidora").ToString = "" Then
                        Errores += 1
                        MsgBox("Revisar el codigo de distribuidora.")
                        Exit Sub
                    End If
                    ' Pads the distributor code to four digits, so 12 becomes "0012". The
                    ' comercializadora code below is formatted the same way.
                    fila2("codigoEmpresaEmisora") = Format(Fila("distribuidora"), "0000")
                    fila2("cups") = Fila("CUPS")
                    fila2("nombreEmpresaDistribuidora") = Fila("NombreDistribuidora")
                    fila2("codigoPostalPS") = Fila("Distripostal")
                    fila2("municipioPS") = Fila("codigoIne")
                    ' codigoProvinciaPS is Distripostal divided by 1000 in SQL. The "00" format
                    ' pads it to two digits, so 8 becomes "08".
                    fila2("codigoProvinciaPS") = Format(Fila("codigoProvinciaPS"), "00")
                    Dim fecha As DateTime
                    ' An unparsable or NULL registration date leaves the column empty instead of
                    ' failing the row.
                    If DateTime.TryParse(Fila("fechaalta").ToString, fecha) Then
                        fila2("fechaAltaSuministro") = Format(fecha, "yyyy-MM-dd")
                    End If

                    Dim codTarifa As String
                    If Fila("tarifa").ToString <> "" Then
                        ' The description is normalized by removing dots, every capital N, and
                        ' spaces before matching. "2.0 TD" becomes "20TD" and maps to "018", and
                        ' "2.0A" becomes "20A" and maps to "001". Any other text maps to "", which
                        ' later takes the six-period power branch.
                        Select Case Fila("tarifa").Replace(".", "").Replace("N", "").Replace(" ", "")
                            Case "20A"
                                codTarifa = "001"
                            Case "30A"
                                codTarifa = "003"
                            Case "20DHA"
                                codTarifa = "004"
                            Case "20ADH"
                                codTarifa = "004"
                            Case "21A"
                                codTarifa = "005"
                            Case "21DHA"
                                codTarifa = "006"
                            Case "20DHS"
                                codTarifa = "007"
                            Case "21DHS"
                                codTarifa = "008"
                            Case "31A"
                                codTarifa = "011"
                            Case "61A"
                                codTarifa = "012"
                            Case "62"
                                codTarifa = "013"
                            Case "63"
                                codTarifa = "014"
                            Case "64"
                                codTarifa = "015"
                            Case "65"
                                codTarifa = "016"
                            Case "61B"
                                codTarifa = "017"
                            Case "20TD"
                                codTarifa = "018"
                            Case "30TD"
                                codTarifa = "019"
                            Case "61TD"
                                codTarifa = "020"
                            Case "62TD"
                                codTarifa = "021"
                            Case "63TD"
                                codTarifa = "022"
                            Case "64TD"
                                codTarifa = "023"
                            Case "30TDVE"
                                codTarifa = "024"
                            Case "61TDVE"
                                codTarifa = "025"
                            Case Else
                                codTarifa = ""
                        End Select
                    Else
                        codTarifa = ""
                        MsgBox("El cliente: " & Fila("codabonado") & " no tiene tarifa asignada, revise este abonado.")
                        ' A customer with no tariff is reported and skipped without adding an
                        ' output row, so the file has fewer rows than the query returned.
                        Continue For
                    End If
                    fila2("tarifaEnVigor") = codTarifa
                    Dim Tension As String = ""
                    If Fila("tension").ToString <> "" Then
                        ' Descriptions containing an X keep the last three characters after the
                        ' spaces are removed. For example, "3 x 230" becomes "3x230" and gives
                        ' "230".
                        If Fila("tension").ToString.ToUpper.Contains("X") Then
                            Dim longitud As Integer
                            longitud = Fila("tension").ToString.Replace(" ", "").Length
                            Tension = Fila("tension").ToString.Replace(" ", "").Substring(longitud - 3, 3)
                        Else
                            Tension = Fila("tension")
                            ' Descriptions of one or two characters are kept as they are and
                            ' usually reach the default "02" in the mapping below.
                            If Tension.ToString.Replace(" ", "").Length > 2 Then

                                Dim valorNum As Double = 0

                                ' A trailing unit is dropped by taking up to three characters before
                                ' the last one, so "230 V" becomes "230V" and yields "230". If
                                ' those three characters are not a number the value becomes empty
                                ' and maps to the default. A description ending in a digit has its
                                ' spaces turned into slashes, so "230 400" becomes "230/400".
                                If Not IsNumeric((Tension.ToString.Substring(Tension.ToString.Length - 1, 1))) Then
                                    Dim longitude As Integer
                                    longitude = Fila("tension").ToString.Replace(" ", "").Length
                                    If Double.TryParse(Fila("tension").ToString.Replace(" ", "").Substring(Math.Max(longitude - 4, 0), Math.Min(longitude - 1, 3)), valorNum) Then
                                        Tension = Fila("tension").ToString.Replace(" ", "").Substring(Math.Max(longitude - 4, 0), Math.Min(longitude - 1, 3))
                                    Else
                                        Tension = ""
                                    End If
                                Else
                                    ' Each space becomes a slash, so "230 400" becomes "230/400",
                                    ' which maps to "06".
                                    Dim ten = Fila("tension").ToString.Replace(" ", "/")
                                    Tension = ten
                                End If

                            End If
                        End If
                    Else
                        ' With no tension text the value becomes "0". No case matches it, so it is
                        ' exported as "02".
                        Tension = 0
                    End If

                    ' The text from before the mapping is kept because the two-digit code cannot
                    ' be used for the phase test further down.
                    Dim TensionOrig As String = Tension
                    ' Converts the voltage text into the output code. Combined voltages use the
                    ' "low/high" form produced above, for example "230/400" gives "06". Anything
                    ' not listed falls back to "02", the code for "230".
                    Select Case Tension
                        Case "220"
                            Tension = "01"
                        Case "230"
                            Tension = "02"
                        Case "380"
                            Tension = "03"
                        Case "220/380"
                            Tension = "04"
                        Case "400"
                            Tension = "05"
                        Case "230/400"
                            Tension = "06"
                        Case "127"
                            Tension = "07"
                        Case "133"
                            Tension = "08"
                        Case "127/220"
                            Tension = "12"
                        Case "133/230"
                            Tension = "14"
                        Case "5000"
                            Tension = "15"
                        Case "6000"
                            Tension = "16"
                        Case "7200"
                            Tension = "17"
                        Case "8000"
                            Tension = "18"
                        Case "10000"
                            Tension = "19"
                        Case "11000"
                            Tension = "20"
                        Case "12000"
                            Tension = "21"
                        Case "13000"
                            Tension = "22"
                        Case "13200"
                            Tension = "23"
                        Case "15000"
                            Tension = "24"
                        Case "16500"
                            Tension = "25"
                        Case "17000"
                            Tension = "26"
                        Case "20000"
                            Tension = "27"
                        Case "22000"
                            Tension = "28"
                        Case "25000"
                            Tension = "29"
                        Case "26500"
                            Tension = "30"
                        Case "30000"
                            Tension = "31"
                        Case "36000"
                            Tension = "32"
                        Case "44000"
                            Tension = "33"
                        Case "45000"
                            Tension = "34"
                        Case "66000"
                            Tension = "35"
                        Case "110000"
                            Tension = "36"
                        Case "132000"
                            Tension = "37"
                        Case "220000"
                            Tension = "38"
                        Case "400000"
                            Tension = "39"
                        Case "1200"
                            Tension = "40"
                        Case "2000"
                            Tension = "41"
                        Case "5500"
                            Tension = "42"
                        Case "55000"
                            Tension = "43"
                        Case "130000"
                            Tension = "44"
                        Case "100"
                            Tension = "45"
                        Case "150"
                            Tension = "46"
                        Case "260/150"
                            Tension = "48"
                        Case "260"
                            Tension = "49"
                        Case Else
                            Tension = "02"
                    End Select

                    fila2("tension") = Tension

                    Dim PC As String = ""
                    ' The maximum power comes from potenciaMaxima, which SQL has already scaled to
                    ' W. When that is empty, pckw_ab is multiplied by 1000 here, so "5" gives
                    ' 5000. When both are empty the value is 0. The same number fills both the BIE
                    ' and the APM columns.
                    If Fila("potenciaMaxima").ToString = "" Then
                        If Fila("pckw_ab").ToString <> "" Then
                            PC = Fila("pckw_ab").ToString * 1000
                        Else
                            PC = 0
                        End If
                    Else
                        PC = Fila("potenciaMaxima")
                    End If
                    fila2("potenciaMaximaBIEEnW") = PC
                    fila2("potenciaMaximaAPMEnW") = PC
                    ' The class is worked out from the raw pckw_ab text, not from the scaled PC. A
                    ' row with only potenciaMaxima therefore gets class "05".
                    fila2("clasificacionPS") = getClasificacion(Fila("pckw_ab").ToString)
                    ' This sends one query per customer. IIf evaluates both branches, which is
                    ' harmless here because they are constants.
                    fila2("disponibilidadICP") = IIf(tieneICP(Fila("codabonado")), 1, 0)
                    fila2("tipoPerfilConsumo") = ""
                    ' Missing extension or access rights become 0. Otherwise the value is already
                    ' in W from the SQL multiplication, and the Int32 column converts it.
                    fila2("valorDerechosExtensionEnW") = IIf(Fila("derechosExtension").ToString = "", 0, Fila("derechosExtension"))
                    fila2("valorDerechosAccesoEnW") = IIf(Fila("derechosAcceso").ToString = "", 0, Fila("derechosAcceso"))
                    ' An owner description starting with "E" (case-insensitive) gives "1", and any
                    ' other text gives "2". When there is no description, a non-empty talqreac
                    ' gives "1" and an empty one gives "2". The ICP owner below follows the same
                    ' rule.
                    If Fila("propiedadEquipo").ToString <> "" Then
                        If Fila("propiedadEquipo").ToString.ToUpper.Substring(0, 1) = "E" Then
                            fila2("propiedadEquipoMedida") = "1"
                        Else
                            fila2("propiedadEquipoMedida") = "2"
                        End If
                    Else
                        If Fila("talqreac").ToString <> "" Then
                            fila2("propiedadEquipoMedida") = "1"
                        Else
                            fila2("propiedadEquipoMedida") = "2"
                        End If
                    End If
                    If Fila("propiedadICP").ToString <> "" Then
                        If Fila("propiedadICP").ToString.ToUpper.Substring(0, 1) = "E" Then
                            fila2("propiedadICP") = "1"
                        Else
                            fila2("propiedadICP") = "2"
                        End If
                    Else
                        If Fila("talqreac").ToString <> "" Then
                            fila2("propiedadICP") = "1"
                        Else
                            fila2("propiedadICP") = "2"
                        End If
                    End If

                    ' The number of contracted-power columns filled depends on the tariff code.
                    ' For "001" and "005" the customer's P2 becomes period 1. For "004", "006" and
                    ' "018", P1 and P3 become periods 1 and 2. Every other code, including "",
                    ' copies P1 to P6 directly. The unused periods are set to 0.
                    Select Case codTarifa
                        Case "001"
                            'LASTA SOLO P2
                            fila2("potenciasContratadasEnWP1") = Fila("P2")
                            fila2("potenciasContratadasEnWP2") = 0
                            fila2("potenciasContratadasEnWP3") = 0
                            fila2("potenciasContratadasEnWP4") = 0
                            fila2("potenciasContratadasEnWP5") = 0
                            fila2("potenciasContratadasEnWP6") = 0

                        Case "005"
                            'LASTA SOLO P2
                            fila2("potenciasContratadasEnWP1") = Fila("P2")
                            fila2("potenciasContratadasEnWP2") = 0
                            fila2("potenciasContratadasEnWP3") = 0
                            fila2("potenciasContratadasEnWP4") = 0
                            fila2("potenciasContratadasEnWP5") = 0
                            fila2("potenciasContratadasEnWP6") = 0
                        Case "004"
                            'LASTA P1 Y P3
                            fila2("potenciasContratadasEnWP1") = Fila("P1")
                            fila2("potenciasContratadasEnWP2") = Fila("P3")
                            fila2("potenciasContratadasEnWP3") = 0
                            fila2("potenciasContratadasEnWP4") = 0
                            fila2("potenciasContratadasEnWP5") = 0
                            fila2("potenciasContratadasEnWP6") = 0
                        Case "006"
                            'LASTA P1 Y P3
                            fila2("potenciasContratadasEnWP1") = Fila("P1")
                            fila2("potenciasContratadasEnWP2") = Fila("P3")
                            fila2("potenciasContratadasEnWP3") = 0
                            fila2("potenciasContratadasEnWP4") = 0
                            fila2("potenciasContratadasEnWP5") = 0
                            fila2("potenciasContratadasEnWP6") = 0
                        Case "018"
                            'LASTA P1 Y P3
                            fila2("potenciasContratadasEnWP1") = Fila("P1")
                            fila2("potenciasContratadasEnWP2") = Fila("P3")
                            fila2("potenciasContratadasEnWP3") = 0
                            fila2("potenciasContratadasEnWP4") = 0
                            fila2("potenciasContratadasEnWP5") = 0
                            fila2("potenciasContratadasEnWP6") = 0
                        Case Else
                            'LASTA P1-P2-P3-P4-P5-P6 
                            fila2("potenciasContratadasEnWP1") = Fila("P1")
                            fila2("potenciasContratadasEnWP2") = Fila("P2")
                            fila2("potenciasContratadasEnWP3") = Fila("P3")
                            fila2("potenciasContratadasEnWP4") = Fila("P4")
                            fila2("potenciasContratadasEnWP5") = Fila("P5")
                            fila2("potenciasContratadasEnWP6") = Fila("P6")
                    End Select

                    Dim fMov As DateTime
                    ' The last contract movement is the latest fechatraspaso in [ABONADOS
                    ' HISTORICO]. It stays empty when there is none or when it cannot be parsed.
                    If DateTime.TryParse(Fila("ultimoMovimineto").ToString, fMov) Then
                        fila2("fechaUltimoMovimientoContrato") = Format(fMov, "yyyy-MM-dd")
                    End If
                    fila2("fechaUltimoCambioComercializador") = getFUCC(Fila("codabonado"))
                    fila2("fechaLimiteDerechosReconocidos") = ""
                    ' With no reading on record, the registration date is used instead. If that
                    ' also fails to parse, f keeps DateTime.MinValue and the column becomes
                    ' "0001-01-01".
                    If Fila("fechalectura").ToString = "" Then
                        Dim f As DateTime
                        DateTime.TryParse(Fila("fechaalta").ToString, f)
                        fila2("fechaUltimaLectura") = Format(f, "yyyy-MM-dd")
                    Else
                        Dim f1 As DateTime
                        If DateTime.TryParse(Fila("fechalectura").ToString, f1) Then
                            fila2("fechaUltimaLectura") = Format(f1, "yyyy-MM-dd")
                        End If
                    End If
                    fila2("importeImpagosEnEuros") = 0
                    ' Decimal commas become dots, so "150,25" becomes "150.25". Customers with no
                    ' deposit rows get the '' from the SQL isnull.
                    fila2("importeDepositoGarantia") = Fila("depositoGarantia").ToString.Replace(",", ".")
                    ' Classifies the holder's ID by its first character and length. A leading
                    ' digit, A or B gives "NI". Other IDs of exactly 12 characters give "PS", and
                    ' the rest give "OT", for example "Z123". An empty NIF also gives "OT".
                    If Fila("NIF").ToString <> "" Then
                        If IsNumeric(Fila("NIF").ToString.Substring(0, 1)) Then
                            fila2("tipoIdTitular") = "NI"
                        Else
                            If Fila("NIF").ToString.Substring(0, 1) = "B" Or Fila("NIF").ToString.Substring(0, 1) = "A" Then
                                fila2("tipoIdTitular") = "NI"
                            Else
                                If Len(Fila("NIF").ToString) = 12 Then
                                    fila2("tipoIdTitular") = "PS"
                                Else
                                    fila2("tipoIdTitular") = "OT"
                                End If
                            End If
                        End If
                    Else
                        fila2("tipoIdTitular") = "OT"
                    End If
                    ' Only an explicit "N" gives 0, and an empty value counts as 1. The column
                    ' name differs in case from the one declared, and DataRow matches it anyway
                    ' because column lookup falls back to a case-insensitive match.
                    fila2("EsViviendaHabitual") = IIf(Fila("viviendahabitual").ToString = "N", 0, 1)
                    If Fila("comercializadora").ToString <> "" Then
                        fila2("codigoComercializadora") = Format(Fila("comercializadora"), "0000")
                    Else
                        fila2("codigoComercializadora") = ""
                    End If
                    ' An empty or "00" telemetering code is exported as "03". Any other
                    ' CodigoOficial is copied unchanged.
                    If Fila("CodigoOficial").ToString = "" Or Fila("CodigoOficial").ToString = "00" Then
                        fila2("codigoTelegestion") = "03"
                    Else
                        fila2("codigoTelegestion") = Fila("CodigoOficial")
                    End If
                    ' Val reads the leading number of the pre-mapping text. "230/400" gives 230
                    ' and so "T", while "127/220" gives 127 and so "M". Empty text gives 0 and so
                    ' "M".
                    If Val(TensionOrig) >= 230 Then
                        fila2("codigoFasesEquipoMedida") = "T"
                    Else
                        fila2("codigoFasesEquipoMedida") = "M"
                    End If
                    If Fila("TipoAutoconsumo").ToString <> "" Then
                        fila2("codigoAutoconsumo") = Fila("TipoAutoconsumo")
                    Else
                        fila2("codigoAutoconsumo") = "00"
                    End If
                    ' With the optional box checked, the contract type, billing period, CNAE,
                    ' metering code and social-bonus flag are filled. Otherwise everything except
                    ' aplicacionBonoSocial stays empty. A seasonal customer ("S") gives contract
                    ' type "03", a customer with a works end date gives "07", and all others give
                    ' "01".
                    If chkOpcionales.Checked = True Then
                        If Fila("TEMPORADA").ToString = "S" Then
                            fila2("codigoTipoContrato") = "03"
                        ElseIf Fila("FechafinalObras").ToString <> "" Then
                            fila2("codigoTipoContrato") = "07"
                        Else
                            fila2("codigoTipoContrato") = "01"
                        End If
                        If Fila("periodofacturacion").ToString = "M" Then
                            fila2("codigoPeriodicidadFacturacion") = "01"
                        Else
                            fila2("codigoPeriodicidadFacturacion") = "02"
                        End If

                        fila2("codigoBIE") = ""
                        fila2("fechaEmisionBIE") = ""
                        fila2("fechaCaducidadBIE") = ""
                        fila2("codigoAPM") = ""
                        fila2("fechaEmisionAPM") = ""
                        fila2("fechaCaducidadAPM") = ""
                        fila2("relacionTransformacionIntensidad") = ""
                        fila2("CNAE") = Fila("CNAE")
                        fila2("codigoModoControlPotencia") = ""
                        fila2("potenciaCGPW") = ""
                        ' The metering code is copied from AcFactura, which the SQL turns to 0
                        ' when it is NULL.
                        Dim codDHEquipo = Fila("Acfactura").ToString

                        fila2("codigoDHEquipoDeMedida") = codDHEquipo
                        fila2("codigoAccesibilidadContador") = ""
                        fila2("codigoPSContratable") = ""
                        fila2("motivoEstadoNoContratable") = ""
                        fila2("codigoTensionMedida") = ""
                        fila2("codigoClaseExpediente") = ""
                        fila2("codigoMotivoExpediente") = ""
                        fila2("codigoTipoSuministro") = ""

                        ' Any non-empty Vulnerabilidad other than "0" marks the social bonus as 1.
                        ' Both branches apply this same rule, so the flag is exported whether or
                        ' not the optional box is checked.
                        If Fila("Vulnerabilidad").ToString <> "0" And Fila("Vulnerabilidad").ToString <> "" Then
                            fila2("aplicacionBonoSocial") = 1
                        Else
                            fila2("aplicacionBonoSocial") = 0
                        End If
                    Else
                        fila2("codigoTipoContrato") = ""
                        fila2("codigoPeriodicidadFacturacion") = ""
                        fila2("codigoBIE") = ""
                        fila2("fechaEmisionBIE") = ""
                        fila2("fechaCaducidadBIE") = ""
                        fila2("codigoAPM") = ""
                        fila2("fechaEmisionAPM") = ""
                        fila2("fechaCaducidadAPM") = ""
                        fila2("relacionTransformacionIntensidad") = ""
                        fila2("CNAE") = ""
                        fila2("codigoModoControlPotencia") = ""
                        fila2("potenciaCGPW") = ""
                        fila2("codigoDHEquipoDeMedida") = ""
                        fila2("codigoAccesibilidadContador") = ""
                        fila2("codigoPSContratable") = ""
                        fila2("motivoEstadoNoContratable") = ""
                        fila2("codigoTensionMedida") = ""
                        fila2("codigoClaseExpediente") = ""
                        fila2("codigoMotivoExpediente") = ""
                        fila2("codigoTipoSuministro") = ""

                        If Fila("Vulnerabilidad").ToString <> "0" And Fila("Vulnerabilidad").ToString <> "" Then
                            fila2("aplicacionBonoSocial") = 1
                        Else
                            fila2("aplicacionBonoSocial") = 0
                        End If
                    End If
                    ' The row is added only after every column has been set, so a row that throws
                    ' partway never reaches the table.
                    tabla.Rows.Add(fila2)

                    cont = cont + 1
                Next
            End If
        Catch ex As Exception
            ' Clearing tabla tells the completed handler to write no file and to reset the data
            ' status instead.
            tabla = Nothing
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. ProgressPercentage holds the current row number and UserState the
    ''' total sent by DoWork, so the label reads, for example, "Registro 3 de 120".
    ''' </summary>
    Private Sub bgDatos_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bgDatos.ProgressChanged
        Try
            lblInfoDatos.Text = "... Registro " & e.ProgressPercentage & " de " & e.UserState & " ..."
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub bgDatos_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgDatos.RunWorkerCompleted
        Try
            If tabla IsNot Nothing Then
                lblInfoDatos.Text = "... Generando fichero ..."
                ficheroDatos = ""
                ' The chained mode writes into the FicherosSIPS subfolder so
                ' comprimirFicherosYenviar can find the file there. A single run writes directly
                ' under AppPath(True). In both cases the name is the current date as yyyy-MM-dd
                ' followed by "_electricidad_ps.csv".
                If todos = True Then
                    ficheroDatos = AppPath(True) & "FicherosSIPS\" & Now.ToString("yyyy-MM-dd") & "_electricidad_ps.csv"
                Else
                    ficheroDatos = AppPath(True) & Now.ToString("yyyy-MM-dd") & "_electricidad_ps.csv"
                End If
                ' The StreamWriter is opened with append set to False, so a second run on the same
                ' day replaces that day's file.
                Using ms As New IO.StreamWriter(ficheroDatos, False, Encoding.UTF8)
                    Rfc4180WriterCV.WriteDataTable(tabla, ms, True)
                End Using
                lblInfoDatos.Text = "Completado"
                cargandoDatos.Visible = False
                ' In chained mode the success message is left to the consumption completion
                ' handler, so only one message is shown for both files.
                If todos = True Then
                    lblInfoConsumos.Text = "... Obteniendo información ..."
                    cargandoConsumos.Visible = True
                    lblInfoConsumos.Visible = True
                    bgConsumos = New BackgroundWorker()
                    bgConsumos.WorkerReportsProgress = True
                    bgConsumos.RunWorkerAsync()
                Else
                    If Errores > 0 Then
                        MessageBox.Show("Ha ocurrido algun error en la generación.", "Welnerio")
                    Else
                        MessageBox.Show("Fichero generado correctamente", "Welnerio")
                    End If
                    pnlProgreso.Visible = False
                End If
            Else
                ' A failed run only resets its own label and spinner. The panel is hidden only if
                ' the consumption spinner is also off, so a consumption run still in progress
                ' keeps its display.
                lblInfoDatos.Text = ""
                lblInfoDatos.Visible = False
                cargandoDatos.Visible = False
                If cargandoDatos.Visible = False And cargandoConsumos.Visible = False Then
                    pnlProgreso.Visible = False
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. It lists the same filtered customers as the data export, then for
    ''' each one reads its invoices from the last two years and adds one output row per invoice.
    ''' Customers with no such invoice add nothing. The query and filters match bgDatos_DoWork, so
    ''' both files cover the same customers.
    ''' </summary>
    Private Sub bgConsumos_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgConsumos.DoWork
        Try
            Dim filAutorizacion As String = ""
            If chkAutorizacion.Checked = False Then filAutorizacion = " and isnull(Abonados.AutorizacionWeb,'')<>'N' "
            ' The meter join again evaluates "empresa - empresa +1" to 1, giving tipoaparato 1 and
            ' claseaparato 1. codigoOficial from the telemetering situation later decides the
            ' reading type.
            Dim ssql As String = "select distinct codabonado, cups, Acfactura " &
                                    ",codigo, codigoOficial " &
                                    " from abonados " &
                                    " left join contadores on Abonados.empresa = Contadores.EMPRESA " &
                                        " and abonados.empresa - abonados.empresa +1 = Contadores.tipoaparato " &
                                        " and abonados.empresa - abonados.empresa +1 = contadores.claseaparato " &
                                        " and contadores.abonado = Abonados.CodAbonado" &
                                    " left join situacionestelegestion on contadores.situacionTG = situacionestelegestion.codigo" &
                                    " where abonados.empresa= @empresa" &
                                    " and (Abonados.ApliMax<>'A' and Abonados.ApliMax<>'T' and Abonados.ApliMax<>'I' AND Abonados.ApliMax <> 'R' ) and isnull(Abonados.Condabo,'')<>'Baja' " & filAutorizacion &
                                    " "

            Dim comando As New SqlClient.SqlCommand(ssql, db)
            comando.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            comando.CommandTimeout = 0
            Dim adapter1 As New SqlClient.SqlDataAdapter(comando)
            Dim tabla1 As New DataTable
            adapter1.Fill(tabla1)

            Dim con As String = tabla1.Rows.Count

            ' Columns are created only after the customer query succeeds. If that query throws,
            ' the Catch sets tablaConsumos to Nothing and no file is written.
            tablaConsumos = New DataTable
            tablaConsumos.Columns.Add("cups")
            tablaConsumos.Columns.Add("fechaInicioConsumo")
            tablaConsumos.Columns.Add("fechaFinConsumo")
            tablaConsumos.Columns.Add("tarifaATR")
            tablaConsumos.Columns.Add("consumoEnergiaActivaEnWhP1")
            tablaConsumos.Columns.Add("consumoEnergiaActivaEnWhP2")
            tablaConsumos.Columns.Add("consumoEnergiaActivaEnWhP3")
            tablaConsumos.Columns.Add("consumoEnergiaActivaEnWhP4")
            tablaConsumos.Columns.Add("consumoEnergiaActivaEnWhP5")
            tablaConsumos.Columns.Add("consumoEnergiaActivaEnWhP6")
            tablaConsumos.Columns.Add("consumoEnergíaReactivaEnVArhP1")
            tablaConsumos.Columns.Add("consumoEnergíaReactivaEnVArhP2")
            tablaConsumos.Columns.Add("consumoEnergíaReactivaEnVArhP3")
            tablaConsumos.Columns.Add("consumoEnergíaReactivaEnVArhP4")
            tablaConsumos.Columns.Add("consumoEnergíaReactivaEnVArhP5")
            tablaConsumos.Columns.Add("consumoEnergíaReactivaEnVArhP6")
            tablaConsumos.Columns.Add("potenciaDemandadaEnWP1")
            tablaConsumos.Columns.Add("potenciaDemandadaEnWP2")
            tablaConsumos.Columns.Add("potenciaDemandadaEnWP3")
            tablaConsumos.Columns.Add("potenciaDemandadaEnWP4")
            tablaConsumos.Columns.Add("potenciaDemandadaEnWP5")
            tablaConsumos.Columns.Add("potenciaDemandadaEnWP6")
            tablaConsumos.Columns.Add("codigoDHEquipoDeMedida")
            tablaConsumos.Columns.Add("codigoTipoLectura")

            If tabla1.Rows.Count = 0 Then
                MessageBox.Show("No hay registros que exportar. El fichero se generará vacío.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                Dim cont As Integer = 1
                For Each Fila As DataRow In tabla1.Rows
                    ' Reads one customer's invoices with a reading date on or after the cutoff and
                    ' a non-negative amount. Tariffs are limited to those whose description, with
                    ' spaces, N and dots removed, is in the same list that the Select Case below
                    ' maps. Energy and power values are truncated to whole numbers by the bigint
                    ' conversion and then multiplied by 1000, so 12.7 becomes 12000. The newest
                    ' reading comes first.
                    Dim sqlNueva As String = "Select                                                                                                        recibografico.cups,                                                                                     recibografico.señalActual,                                                                              tar.Descripcion as tarifa,                                                                              ReciboGrafico.FechaLectura,                                                                             ReciboGrafico.fechalecturaAnt as fechaInicio,                                                           convert(nvarchar(20),isnull(convert(bigint,FacturaPeaje.totconsumoP1),0)    *1000) as totconsumoP1,     convert(nvarchar(20),isnull(convert(bigint,FacturaPeaje.totconsumoP2),0)    *1000) as totconsumoP2,     convert(nvarchar(20),isnull(convert(bigint,FacturaPeaje.totconsumoP3),0)    *1000) as totconsumoP3,     convert(nvarchar(20),isnull(convert(bigint,FacturaPeaje.totconsumoP4),0)    *1000) as totconsumoP4,     convert(nvarchar(20),isnull(convert(bigint,FacturaPeaje.totconsumoP5),0)    *1000) as totconsumoP5,     convert(nvarchar(20),isnull(convert(bigint,FacturaPeaje.totconsumoP6),0)    *1000) as totconsumoP6,     convert(nvarchar(20),isnull(convert(bigint,FacturaPeaje.TotConsumoReacP1),0)*1000) as TotConsumoReacP1, convert(nvarchar(20),isnull(convert(bigint,FacturaPeaje.TotConsumoReacP2),0)*1000) as TotConsumoReacP2, convert(nvarchar(20),isnull(convert(bigint,FacturaPeaje.TotConsumoReacP3),0)*1000) as TotConsumoReacP3, convert(nvarchar(20),isnull(convert(bigint,FacturaPeaje.TotConsumoReacP4),0)*1000) as TotConsumoReacP4, convert(nvarchar(20),isnull(convert(bigint,FacturaPeaje.TotConsumoReacP5),0)*1000) as TotConsumoReacP5, convert(nvarchar(20),isnull(convert(bigint,FacturaPeaje.TotConsumoReacP6),0)*1000) as TotConsumoReacP6, convert(nvarchar(20),isnull(convert(bigint,FacturaPeaje.LecturaMaxP1),0)    *1000) as LecturaMaxP1,     convert(nvarchar(20),isnull(convert(bigint,FacturaPeaje.LecturaMaxP2),0)    *1000) as LecturaMaxP2,     convert(nvarchar(20),isnull(convert(bigint,FacturaPeaje.LecturaMaxP3),0)    *1000) as LecturaMaxP3,     convert(nvarchar(20),isnull(convert(bigint,FacturaPeaje.LecturaMaxP4),0)    *1000) as LecturaMaxP4,     convert(nvarchar(20),isnull(convert(bigint,FacturaPeaje.LecturaMaxP5),0)    *1000) as LecturaMaxP5,     convert(nvarchar(20),isnull(convert(bigint,FacturaPeaje.LecturaMaxP6),0)    *1000) as LecturaMaxP6      from FacturaPeaje                                                                                           inner join ReciboGrafico                                                                                	on FActuraPeaje.empresa=Recibografico.empresa                                                        	and facturapeaje.codabonado=recibografico.codabonado                                                 	and facturapeaje.año=recibografico.añolectura                                                        	and Facturapeaje.mes=recibografico.bimlectura                                                        	and facturapeaje.numfactura=recibografico.numfactura                                                 left join EstructuraTarifasPeajes tar                                                                   	on ReciboGrafico.Empresa = tar.Empresa                                                               	and ReciboGrafico.Tarifa = tar.Tarifa                                                                                where                                                                                                   ReciboGrafico.empresa = @empresa                                           And FacturaPeaje.CodAbonado = @abonado                                             And ReciboGrafico.FechaLectura Is Not null                                                          And ReciboGrafico.importe >= 0                                                                      and ReciboGrafico.FechaLectura >= @fecha and Replace(Replace(Replace(descripcion,' ',''),'N',''),'.', '') in ('20A','30A','20DHA','20ADH','21A','21DHA','20DHS','21DHS','31A','61A','62','63','64','65','61B','20TD','30TD','61TD','62TD','63TD','64TD','30TDVE','61TDVE') order by ReciboGrafico.FechaLectura desc "

                    Dim comando2 As New SqlClient.SqlCommand(sqlNueva, db)
                    comando2.Parameters.AddWithValue("@empresa", CodigoEmpresa)
                    comando2.Parameters.AddWithValue("@abonado", Fila("codabonado"))
                    ' The cutoff is midnight two years before the current moment. Formatting and
                    ' parsing Now keeps the date, and .Date removes the time.
                    comando2.Parameters.AddWithValue("@fecha", DateTime.Parse(Now.AddYears(-2)).Date)
                    comando2.CommandTimeout = 0
                    Dim adapter2 As New SqlClient.SqlDataAdapter(comando2)
                    Dim tabla2 As New DataTable
                    adapter2.Fill(tabla2)
                    ' Progress is reported after the customer's invoice query, so the counter
                    ' shows customers finished, not invoices.
                    bgConsumos.ReportProgress(cont, tabla1.Rows.Count)
                    ' Each invoice becomes one row of the file, so one customer can contribute up
                    ' to about two years of billing periods.
                    If tabla2.Rows.Count > 0 Then
                        For Each fila2 As DataRow In tabla2.Rows
                            Dim fila3 As DataRow = tablaConsumos.NewRow

                            fila3("cups") = Fila("cups")

                            Dim dFLec As DateTime
                            If DateTime.TryParse(fila2("fechaLectura").ToString, dFLec) Then
                                fila3("fechaFinConsumo") = Format(dFLec, "yyyy-MM-dd")
                            End If

                            Dim dFLecANT As DateTime
                            If DateTime.TryParse(fila2("fechaInicio").ToString, dFLecANT) Then
                                fila3("fechaInicioConsumo") = Format(dFLecANT, "yyyy-MM-dd")
                            End If

                            Dim codTarifa As String
                            If fila2("tarifa").ToString <> "" Then
                                ' Uses the same normalization and code table as the data export.
                                ' Because the query already kept only descriptions that normalize
                                ' to a listed name, every returned invoice normally matches a
                                ' case.
                                Select Case fila2("tarifa").Replace(".", "").Replace("N", "").Replace(" ", "")
                                    Case "20A"
                                        codTarifa = "001"
                                    Case "30A"
                                        codTarifa = "003"
                                    Case "20DHA"
                                        codTarifa = "004"
                                    Case "20ADH"
                                        codTarifa = "004"
                                    Case "21A"
                                        codTarifa = "005"
                                    Case "21DHA"
                                        codTarifa = "006"
                                    Case "20DHS"
                                        codTarifa = "007"
                                    Case "21DHS"
                                        codTarifa = "008"
                                    Case "31A"
                                        codTarifa = "011"
                                    Case "61A"
                                        codTarifa = "012"
                                    Case "62"
                                        codTarifa = "013"
                                    Case "63"
                                        codTarifa = "014"
                                    Case "64"
                                        codTarifa = "015"
                                    Case "65"
                                        codTarifa = "016"
                                    Case "61B"
                                        codTarifa = "017"
                                    Case "20TD"
                                        codTarifa = "018"
                                    Case "30TD"
                                        codTarifa = "019"
                                    Case "61TD"
                                        codTarifa = "020"
                                    Case "62TD"
                                        codTarifa = "021"
                                    Case "63TD"
                                        codTarifa = "022"
                                    Case "64TD"
                                        codTarifa = "023"
                                    Case "30TDVE"
                                        codTarifa = "024"
                                    Case "61TDVE"
                                        codTarifa = "025"
                                    Case Else
                                        codTarifa = ""
                                End Select
                            Else
                                codTarifa = ""
                                MsgBox("El cliente: " & Fila("codabonado") & " no tiene tarifa asignada, revise este abonado.")
                            End If
                            fila3("tarifaATR") = codTarifa

                            ' Period columns follow the tariff code. "001" and "005" move period 2
                            ' into slot 1, and "004" and "006" move periods 1 and 3 into slots 1
                            ' and 2. Here "018" falls to the six-period branch, unlike the
                            ' contracted-power mapping of the data file, which treats it like
                            ' "004".
                            If codTarifa = "001" Or codTarifa = "005" Then
                                fila3("consumoEnergiaActivaEnWhP1") = fila2("totconsumoP2")
                                fila3("consumoEnergiaActivaEnWhP2") = 0
                                fila3("consumoEnergiaActivaEnWhP3") = 0
                                fila3("consumoEnergiaActivaEnWhP4") = 0
                                fila3("consumoEnergiaActivaEnWhP5") = 0
                                fila3("consumoEnergiaActivaEnWhP6") = 0

                                fila3("consumoEnergíaReactivaEnVArhP1") = fila2("TotConsumoReacP2")
                                fila3("consumoEnergíaReactivaEnVArhP2") = 0
                                fila3("consumoEnergíaReactivaEnVArhP3") = 0
                                fila3("consumoEnergíaReactivaEnVArhP4") = 0
                                fila3("consumoEnergíaReactivaEnVArhP5") = 0
                                fila3("consumoEnergíaReactivaEnVArhP6") = 0

                                fila3("potenciaDemandadaEnWP1") = fila2("LecturaMaxP2")
                                fila3("potenciaDemandadaEnWP2") = 0
                                fila3("potenciaDemandadaEnWP3") = 0
                                fila3("potenciaDemandadaEnWP4") = 0
                                fila3("potenciaDemandadaEnWP5") = 0
                                fila3("potenciaDemandadaEnWP6") = 0
                            ElseIf codTarifa = "004" Or codTarifa = "006" Then
                                fila3("consumoEnergiaActivaEnWhP1") = fila2("totconsumoP1")
                                fila3("consumoEnergiaActivaEnWhP2") = fila2("totconsumoP3")
                                fila3("consumoEnergiaActivaEnWhP3") = 0
                                fila3("consumoEnergiaActivaEnWhP4") = 0
                                fila3("consumoEnergiaActivaEnWhP5") = 0
                                fila3("consumoEnergiaActivaEnWhP6") = 0

                                fila3("consumoEnergíaReactivaEnVArhP1") = fila2("TotConsumoReacP1")
                                fila3("consumoEnergíaReactivaEnVArhP2") = fila2("TotConsumoReacP3")
                                fila3("consumoEnergíaReactivaEnVArhP3") = 0
                                fila3("consumoEnergíaReactivaEnVArhP4") = 0
                                fila3("consumoEnergíaReactivaEnVArhP5") = 0
                                fila3("consumoEnergíaReactivaEnVArhP6") = 0

                                fila3("potenciaDemandadaEnWP1") = fila2("LecturaMaxP1")
                                fila3("potenciaDemandadaEnWP2") = fila2("LecturaMaxP3")
                                fila3("potenciaDemandadaEnWP3") = 0
                                fila3("potenciaDemandadaEnWP4") = 0
                                fila3("potenciaDemandadaEnWP5") = 0
                                fila3("potenciaDemandadaEnWP6") = 0
                            Else
                                fila3("consumoEnergiaActivaEnWhP1") = fila2("totconsumoP1")
                                fila3("consumoEnergiaActivaEnWhP2") = fila2("totconsumoP2")
                                fila3("consumoEnergiaActivaEnWhP3") = fila2("totconsumoP3")
                                fila3("consumoEnergiaActivaEnWhP4") = fila2("totconsumoP4")
                                fila3("consumoEnergiaActivaEnWhP5") = fila2("totconsumoP5")
                                fila3("consumoEnergiaActivaEnWhP6") = fila2("totconsumoP6")

                                fila3("consumoEnergíaReactivaEnVArhP1") = fila2("TotConsumoReacP1")
                                fila3("consumoEnergíaReactivaEnVArhP2") = fila2("TotConsumoReacP2")
                                fila3("consumoEnergíaReactivaEnVArhP3") = fila2("TotConsumoReacP3")
                                fila3("consumoEnergíaReactivaEnVArhP4") = fila2("TotConsumoReacP4")
                                fila3("consumoEnergíaReactivaEnVArhP5") = fila2("TotConsumoReacP5")
                                fila3("consumoEnergíaReactivaEnVArhP6") = fila2("TotConsumoReacP6")

                                fila3("potenciaDemandadaEnWP1") = fila2("LecturaMaxP1")
                                fila3("potenciaDemandadaEnWP2") = fila2("LecturaMaxP2")
                                fila3("potenciaDemandadaEnWP3") = fila2("LecturaMaxP3")
                                fila3("potenciaDemandadaEnWP4") = fila2("LecturaMaxP4")
                                fila3("potenciaDemandadaEnWP5") = fila2("LecturaMaxP5")
                                fila3("potenciaDemandadaEnWP6") = fila2("LecturaMaxP6")
                            End If

                            If chkOpcionales.Checked = True Then
                                Dim codDHEquipo = Fila("Acfactura").ToString

                                fila3("codigoDHEquipoDeMedida") = codDHEquipo
                                ' The invoice's reading signal wins. ESTIMADA gives 40 and CLIENTE
                                ' gives 50. Otherwise a telemetering code of "01" gives 11, and
                                ' anything else gives 30.
                                If fila2("SeñalActual") = "ESTIMADA" Then
                                    fila3("codigoTipoLectura") = 40
                                ElseIf fila2("SeñalActual") = "CLIENTE" Then
                                    fila3("codigoTipoLectura") = 50
                                ElseIf Fila("codigoOficial").ToString = "01" Then
                                    fila3("codigoTipoLectura") = 11
                                Else
                                    fila3("codigoTipoLectura") = 30
                                End If
                            Else
                                fila3("codigoDHEquipoDeMedida") = ""
                                fila3("codigoTipoLectura") = ""
                            End If

                            tablaConsumos.Rows.Add(fila3)
                        Next
                    End If
                    ' cont counts customers, matching the total sent as UserState.
                    cont = cont + 1
                Next
            End If
        Catch ex As Exception
            ' Nothing tells the completed handler that this run failed, so it resets the
            ' consumption status and writes no file.
            tablaConsumos = Nothing
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub bgConsumos_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bgConsumos.ProgressChanged
        Try
            lblInfoConsumos.Text = "... Registro " & e.ProgressPercentage & " de " & e.UserState & " ..."
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. It writes tablaConsumos to a dated UTF-8 CSV in the same place and in
    ''' the same way as the data file, then hides the panel once both spinners are off.
    ''' </summary>
    Private Sub bgConsumos_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bgConsumos.RunWorkerCompleted
        Try
            ' tablaConsumos is Nothing when the consumption run failed, so a failed run writes no
            ' file.
            If tablaConsumos IsNot Nothing Then
                lblInfoConsumos.Text = "... Generando fichero ..."
                ficheroConsumos = ""
                If todos = True Then
                    ficheroConsumos = AppPath(True) & "FicherosSIPS\" & Now.ToString("yyyy-MM-dd") & "_electricidad_consumos.csv"
                Else
                    ficheroConsumos = AppPath(True) & Now.ToString("yyyy-MM-dd") & "_electricidad_consumos.csv"
                End If

                Using ms As New IO.StreamWriter(ficheroConsumos, False, Encoding.UTF8)
                    Rfc4180WriterCV.WriteDataTable(tablaConsumos, ms, True)
                End Using
                lblInfoConsumos.Text = "Completado"
                cargandoConsumos.Visible = False
                ' The success message is shown only when the data spinner is also off. A data run
                ' that is still working keeps the panel open and will report by itself later.
                If cargandoDatos.Visible = False And cargandoConsumos.Visible = False Then
                    pnlProgreso.Visible = False
                    MessageBox.Show("Fichero generado correctamente", "Welnerio")
                End If
            Else
                lblInfoConsumos.Text = ""
                lblInfoConsumos.Visible = False
                cargandoConsumos.Visible = False
                If cargandoDatos.Visible = False And cargandoConsumos.Visible = False Then
                    pnlProgreso.Visible = False
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Packs the three export files into one zip and uploads it. It first gets the distributor code
    ''' that names the zip, then adds ficheroDatos, ficheroConsumos and ficheroLOPD with no folder
    ''' inside the archive. It saves the zip into FicherosSIPS, replacing any earlier one, and sends
    ''' it to the FTP folder under the same name. Any exception stops the remaining steps and is
    ''' shown in a message box.
    ''' </summary>
    Private Sub comprimirFicherosYenviar()
        Try
            codempresa = getCodEmpresa()
            ' With no code in the database, the user types one, and "0000" is offered as the
            ' default. If the dialog is cancelled, InputBox returns "" and the zip name starts
            ' directly with "_CNMC".
            If codempresa = "" Then
                codempresa = InputBox("No se ha encontrado el código de distribuidora. Por favor, indíquelo a continuación ", "Welnerio", "0000")
            End If
            Dim Carpeta As String = AppPath(True) & "FicherosSIPS"
            Dim DirInfo As New System.IO.DirectoryInfo(Carpeta)

            Dim zip As New Ionic.Zip.ZipFile
            ' The empty directory argument puts each file at the root of the archive under its own
            ' file name. The three paths must be set and the files must exist before this point.
            zip.AddFile(ficheroDatos, "")
            zip.AddFile(ficheroConsumos, "")
            zip.AddFile(ficheroLOPD, "")

            ' An existing zip with the same name is deleted first, so the saved archive holds only
            ' the files added above.
            If System.IO.File.Exists(AppPath(True) & "FicherosSIPS\" & codempresa & "_CNMC.zip") = True Then System.IO.File.Delete(AppPath(True) & "FicherosSIPS\" & codempresa & "_CNMC.zip")

            zip.Save(AppPath(True) & "FicherosSIPS\" & codempresa & "_CNMC.zip")
            ' The remote path is the FTP base plus "/" plus the zip name. The third argument is
            ' passed, but the upload uses only the first two.
            subirFichero(AppPath(True) & "FicherosSIPS\" & codempresa & "_CNMC.zip", FTP & "/" & codempresa & "_CNMC.zip", FTP)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Uploads one local file to the given FTP URI in binary mode and active mode, streaming it in
    ''' 2048-byte chunks. It returns String.Empty both after a successful upload and after a
    ''' failure. A failure is shown only through its message box, so callers cannot tell the two
    ''' apart from the return value.
    ''' </summary>
    Public Function subirFichero(ByVal RutaLocal As String, ByVal destino As String, ByVal dir As String) As String
        Try
            ' Obtiene el objeto asociado al fichero que se va a transferir
            Dim fichero As New System.IO.FileInfo(RutaLocal)
            ' Crea el objeto de transferencia
            Dim rutaremota As String
            rutaremota = destino
            Dim peticion As System.Net.FtpWebRequest = Net.WebRequest.Create(New Uri(destino))
            ' Configura el login y password
            peticion.Credentials = New System.Net.NetworkCredential(UserFTP, PassFTP)
            ' No mantiene la conexión activa tras la transferencia
            peticion.KeepAlive = False
            ' Active mode makes the server open the data connection back to this machine instead
            ' of the client connecting to a port opened by the server.
            peticion.UsePassive = False
            ' Especifica que desea enviar un fichero
            peticion.Method = System.Net.WebRequestMethods.Ftp.UploadFile
            ' Especifica que el tipo de transferencia será binario
            peticion.UseBinary = True
            ' Notifica al servidor el tamaño del fichero a transferir
            peticion.ContentLength = fichero.Length
            ' Establece el tamaño del buffer
            Dim BufferSize As Integer = 2048
            ' VB array bounds are upper indices, so this buffer has 2049 bytes. Each Read asks for
            ' at most 2048 bytes, so the extra byte is never filled.
            Dim content(BufferSize) As Byte
            Dim dataRead As Integer
            ' Abre el fichero para lectura
            Using fs As System.IO.FileStream = fichero.OpenRead()
            ' Almacena el fichero en el stream de petición
            Using rs As System.IO.Stream = peticion.GetRequestStream()
            'Lee el fichero
            dataRead = fs.Read(content, 0, BufferSize)
            ' Read returns 0 only at the end of the file. Each pass writes exactly the bytes just
            ' read, so a short final chunk is not padded.
            Do While dataRead <> 0
                ' Escribe el contenido del fichero en el stream FTP
                rs.Write(content, 0, dataRead)
                dataRead = fs.Read(content, 0, BufferSize)
            Loop
            ' Cierra el Stream de petición
            rs.Close()
            ' Cierra el Stream del archivo subido
            fs.Close()
            End Using
            End Using

            ' The request stream is closed without calling GetResponse. Errors raised while
            ' writing still reach the Catch, and success returns an empty string.
            Return (String.Empty)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Opens the PDF at the path in rutaPDFV2 with the program registered for that file type. An
    ''' empty path only shows a message, and a path that does not exist raises an error that the
    ''' Catch shows.
    ''' </summary>
    Private Sub btnPDF_Click(sender As System.Object, e As System.EventArgs) Handles btnPDF.Click
        Try
            If rutaPDFV2.ToString = "" Then
                MsgBox("Fichero no encontrado, compruebe la ruta.")
            Else
                System.Diagnostics.Process.Start(rutaPDFV2)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the file at the path in rutaCIR the same way, with the same handling of empty and
    ''' invalid paths.
    ''' </summary>
    Private Sub btnCircular_Click(sender As System.Object, e As System.EventArgs) Handles btnCircular.Click
        Try
            If rutaCIR.ToString = "" Then
                MsgBox("Fichero no encontrado, compruebe la ruta.")
            Else
                System.Diagnostics.Process.Start(rutaCIR)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub Label3_Click(sender As System.Object, e As System.EventArgs) Handles Label3.Click

    End Sub

    ''' <summary>
    ''' Closes the form from the toolbar, the same way the Salir button does.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton1.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
End Class
