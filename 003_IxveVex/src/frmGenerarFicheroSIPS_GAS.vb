Imports System.IO
Imports System.Data.OleDb
Imports WinSCP
Imports System.Data.SqlClient
Imports Ionic.Zip
Imports System.ComponentModel
Imports System.Net
Imports ClosedXML.Excel

''' <summary>
''' The form shares its state between worker threads and UI handlers. Each DoWork assigns its table
''' field, and only the matching completed handler reads it, once that worker has finished.
''' </summary>
Public Class frmGenerarFicheroSIPS_GAS
    ''' <summary>
    ''' Result of the data export. It is set to Nothing when DoWork fails, which tells
    ''' bgDatos_RunWorkerCompleted to skip writing the file.
    ''' </summary>
    Private tabla As DataTable
    ''' <summary>
    ''' Result of the consumption export, with the same Nothing-on-failure rule as tabla.
    ''' </summary>
    Private tablaConsumos As DataTable
    ''' <summary>
    ''' Result of the holders export, with the same Nothing-on-failure rule as tabla.
    ''' </summary>
    Private tablaLOPD As DataTable
    ''' <summary>
    ''' A new worker is assigned on every run. Because the field is WithEvents, each assignment
    ''' wires the Handles methods below to the new instance.
    ''' </summary>
    Friend WithEvents bgDatos As BackgroundWorker
    Friend WithEvents bgConsumos As BackgroundWorker
    Friend WithEvents bgLOPD As BackgroundWorker
    ''' <summary>
    ''' True only while the chained "all" run is in progress. It selects the FicherosSIPS subfolder
    ''' for output, makes each completed handler start the next step, and triggers the zip and
    ''' upload at the end.
    ''' </summary>
    Private todos As Boolean = False
    ''' <summary>
    ''' Full path of the last data CSV written. comprimirFicherosYenviar zips it, so the chain must
    ''' have set it before that call.
    ''' </summary>
    Private ficheroDatos As String = ""
    ''' <summary>
    ''' Full path of the last consumption CSV written, zipped by comprimirFicherosYenviar.
    ''' </summary>
    Private ficheroConsumos As String = ""
    ''' <summary>
    ''' Full path of the last holders CSV written, zipped by comprimirFicherosYenviar.
    ''' </summary>
    Private ficheroLOPD As String = ""
    ''' <summary>
    ''' Distributor code used to name the zip and the remote file. It is set in
    ''' comprimirFicherosYenviar from getCodEmpresa or from user input.
    ''' </summary>
    Private codempresa As String = ""
    ''' <summary>
    ''' Upload result. btnGenerarTodos's chain reads it in bgLOPD_RunWorkerCompleted to decide
    ''' whether to show the completion message.
    ''' </summary>
    Private enviado As Boolean = False
    ''' <summary>
    ''' Base FTP folder. subirFichero uploads to it, and comprimirFicherosYenviar appends the zip
    ''' name to build the target URI.
    ''' </summary>
    Private FTP As String = "ftp://portal.example/xls"
    ''' <summary>
    ''' User name passed to NetworkCredential in subirFichero.
    ''' </summary>
    Private UserFTP As String = "<FTP_USER>"
    ''' <summary>
    ''' Password passed to NetworkCredential in subirFichero together with UserFTP.
    ''' </summary>
    Private PassFTP As String = "<FTP_PASSWORD>"
#Region "Inicialización"
    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Sets up the form on load. The chained export-and-upload button stays usable only when the
    ''' company row has the portal flag set.
    ''' </summary>
    Private Sub frmGenerarFicheroSIPS_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            If tienePortalSige() = False Then
                btnGenerarTodos.Enabled = False
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the portalsige column for the current company. It returns True only when a row exists
    ''' and the value's text is exactly "1". A missing row, a NULL (which becomes ""), any other
    ''' value or a query error all give False, and an error also shows its message.
    ''' </summary>
    Private Function tienePortalSige() As Boolean
        Try
            Dim sql As String = "select portalsige from empresa where codigoempresa=@empresa"
            Dim db As New SqlCommand(sql, Datos.db)
            db.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            Dim da As New SqlDataAdapter(db)
            Dim tb As New DataTable
            da.Fill(tb)

            If tb.Rows.Count > 0 Then
                If tb.Rows(0).Item("portalsige").ToString <> "1" Then Return False
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
            Return False
        End Try
    End Function
#End Region

#Region "Generar Datos"
    Private Sub btnDatos_Click(sender As Object, e As EventArgs) Handles btnDatos.Click


        Try
            If MessageBox.Show("¿Desea crear ahora el fichero de Datos?", "Welnerio", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Cancel Then Exit Sub

            todos = False
            ' Labels of the other two exports are cleared only when the panel is hidden, so
            ' results of another single run that is still showing are kept.
            If pnlProgreso.Visible = False Then
                lblInfoConsumos.Text = ""
                lblInfoLOPD.Text = ""
            End If
            pnlProgreso.Visible = True

            lblInfoDatos.Text = "... Obteniendo información ..."
            cargandoDatos.Visible = True
            lblInfoDatos.Visible = True

            ' The worker is recreated rather than reused, so each run starts with fresh event
            ' wiring through the WithEvents field.
            bgDatos = New BackgroundWorker()
            bgDatos.WorkerReportsProgress = True
            bgDatos.RunWorkerAsync()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Maps the pckw_ab text to a class by inclusive upper bounds of 15, 50, 450 and 10000. For
    ''' example, "30" gives "Tipo 4", exactly "15" gives "Tipo 5", and "12000" gives "Tipo 1". An
    ''' empty string counts as 0 and gives "Tipo 5".
    ''' </summary>
    Private Function getClasificacion(potencia As String) As String
        ' If Double.Parse fails, the handler shows the error and resumes after the failing line
        ' with pot still 0, so unparseable text is classified as "Tipo 5". Parsing follows the
        ' current culture's decimal separator.
        On Error GoTo L0

        Dim pot As Double

        If potencia <> "" Then
            pot = Double.Parse(potencia)
        Else
            pot = 0
        End If
        Dim resu As String = ""

        If pot <= 15 Then
            resu = "Tipo 5"
        ElseIf pot <= 50 Then
            resu = "Tipo 4"
        ElseIf pot <= 450 Then
            resu = "Tipo 3"
        ElseIf pot <= 10000 Then
            resu = "Tipo 2"
        Else
            resu = "Tipo 1"
        End If

        getClasificacion = resu
        Exit Function

L0:
        MsgBox(Err.Description)
        Resume Next

    End Function

    ''' <summary>
    ''' Returns the latest agenda date of any supply-change request in the state whose key is 'CE'
    ''' for this subscriber, formatted yyyy-MM-dd. It is called once per row in bgDatos_DoWork, so
    ''' every data row costs one extra query.
    ''' </summary>
    Private Function getFUCC(abonado As String) As String
        Try
            'Se coge el último cambio con estado CE, hagan el cambio que hagan, aunque sea posterior a la CE
            'Si hubiera más de una CE con la misma fecha tomar la última
            Dim sql As String = "SELECT max(CambiosCAgenda.Fecha) as UltimoCambio FROM Abonados  INNER JOIN CambiosCDatos ON Abonados.empresa = dbo.CambiosCDatos.Empresa AND dbo.Abonados.CodAbonado = dbo.CambiosCDatos.ActualCliente  INNER JOIN CambiosCAgenda ON CambiosCDatos.Empresa = CambiosCAgenda.Empresa AND CambiosCDatos.ActualCliente = CambiosCAgenda.ActualCliente AND              CambiosCDatos.Secuencia = CambiosCAgenda.Secuencia  INNER JOIN CambiosCEstados ON CambiosCAgenda.Empresa = CambiosCEstados.Empresa AND CambiosCAgenda.Estado = CambiosCEstados.Codigo  WHERE (CambiosCEstados.Clave = N'CE') and Abonados.empresa = @empresa and codabonado= @abonado"
            Dim db As New SqlCommand(sql, Datos.db)
            db.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            db.Parameters.AddWithValue("@abonado", abonado)
            Dim da As New SqlDataAdapter(db)
            Dim tb As New DataTable
            da.Fill(tb)

            ' MAX without GROUP BY still yields one row, holding NULL when nothing matches. The
            ' TryParse below then fails on the empty text and "" is returned, so this guard only
            ' covers an empty result set.
            If tb.Rows.Count = 0 Then Return ""

            Dim dt As New Date
            If Date.TryParse(tb.Rows(0).Item(0).ToString, dt) Then Return Format(dt, "yyyy-MM-dd")
            Return ""

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Counts this subscriber's devices with tipoaparato 1 and claseaparato 4 or 5, and returns
    ''' True when the count is above zero. Errors show the message and count as False, so that row
    ''' is exported with disponibilidadICP 0.
    ''' </summary>
    Private Function tieneICP(abonado As String) As Boolean
        Try
            Dim sql As String = "select COUNT(*) from contadores where EMPRESA = @empresa and tipoaparato = 1 and (claseaparato = 4 or claseaparato = 5) and abonado= @abonado "
            Dim db As New SqlCommand(sql, Datos.db)
            db.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            db.Parameters.AddWithValue("@abonado", abonado)
            Dim da As New SqlDataAdapter(db)
            Dim tb As New DataTable
            da.Fill(tb)

            If tb.Rows.Count = 0 Then Return False
            If CInt(tb.Rows(0).Item(0)) = 0 Then Return False

            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Chooses the distributor code that names the zip. No rows gives "", one row gives its Codigo,
    ''' and several rows give the first one marked Propia = 'S', or "" when none is marked. Codes
    ''' are left-padded with zeros to four characters, so "27" becomes "0027", while longer codes
    ''' are not cut.
    ''' </summary>
    Private Function getCodEmpresa() As String
        Try
            Dim sql As String = "select * from empresasDistribuidoras where EMPRESA = @empresa "
            Dim db As New SqlCommand(sql, Datos.db)
            db.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            Dim da As New SqlDataAdapter(db)
            Dim tb As New DataTable
            da.Fill(tb)

            If tb.Rows.Count = 0 Then Return ""

            If tb.Rows.Count = 1 Then Return tb.Rows(0).Item("Codigo").ToString.PadLeft(4, "0")

            Dim da_prop() As DataRow = tb.Select("Propia = 'S'")
            If da_prop.Count > 0 Then Return da_prop(0)("Codigo").ToString.PadLeft(4, "0")
            Return ""

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Runs on the worker thread and builds tabla: one CSV row per active subscriber, ordered by
    ''' CUPS. It also runs tieneICP and getFUCC for every row, so the total time grows with two
    ''' extra queries per subscriber.
    ''' </summary>
    Private Sub bgDatos_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgDatos.DoWork
        Try

            ' With the authorisation box unchecked, subscribers whose AutorizacionWeb is 'N' are
            ' left out, and NULL counts as authorised. With it checked, every active subscriber is
            ' included. bgConsumos_DoWork applies the same rule.
            Dim condicion As String = ""
            If chkAutorizacion.Checked = False Then
                condicion = " and isnull(Abonados.AutorizacionWeb,'')<>'N' "
            End If


            ' Each joined subquery collapses to one row per subscriber: the latest reading date,
            ' the deposit amount summed over movements whose tipo-concepto pair is keyed 'DEP' in
            ' DerechosImportes, extension and access power summed for 'EXT' and 'ACC', and the
            ' latest history transfer date. The expressions "abonados.empresa - abonados.empresa
            ' +1" and "+4" evaluate to the constants 1 and 4, so the meter join matches tipo 1
            ' clase 1 and the ICP join matches tipo 1 clase 4. Power values are multiplied by
            ' 1000. Only the condicion text is concatenated in; the company code goes in as a
            ' parameter.
            Dim sq As String = "Select Empresa.Oficio as distribuidora, Abonados.CUPS, Abonados.Distripostal," &
                "(isnull(Domicilios.NombreCalle, '') + ' ' + isnull(convert(nvarchar(10),Abonados.NumDomicilio),'') + ' ' +  isnull(Abonados.ExtNumeroDomici1,'') + ' ' + isnull(Abonados.AmpExtension1,'')) as direccionPS ," &
                "Ciudades.[texto-ciudad] as poblacion, Abonados.fechaalta,tar.Descripcion as tarifa, " &
                " TensionSuministro.Descripcion as tension,(Abonados.PotenciaMaxima*1000) as potenciaMaxima,ClientesSinICP.Cliente as ClienteSinIcp," &
                "Abonados.pckw_ab,isnull(Abonados.AcFactura,0) as AcFactura,(extension.derechosExtension*1000) as derechosExtension,(acceso.derechosAcceso*1000) as derechosAcceso," &
                " propiedades.Descripcion as propiedadEquipo,propiedadesICP.Descripcion as propiedadICP, " &
                " (convert(nvarchar(20),Abonados.Pot1 * 1000) + ';' + convert(nvarchar(20),Abonados.Pot2*1000)+ ';' +convert(nvarchar(20),Abonados.Pot3*1000) + ';' +convert(nvarchar(20),Abonados.pot4*1000)+ ';' +convert(nvarchar(20),Abonados.Pot5*1000)+ ';' +convert(nvarchar(20),Abonados.Pot6*1000)) as potencias," &
                " historico.ultimoMovimineto, lectura.fechalectura, isnull(deposito.importe,'') as depositoGarantia, Abonados.NIF, " &
                " abonados.nombretitular, (isnull(DomiciliosTit.NombreCalle, '') + ' ' + isnull(convert(nvarchar(10),Abonados.NumeroTitular),'') + ' ' +  isnull(Abonados.ExtensionTitular,'') + ' ' + isnull(Abonados.AclaradorTitular,'') + ', ' + CiudadesTit.[texto-ciudad] + ' (' + CodigoPostalTitular + ') ' + provinciastit.[prov-nom]) as direccionTitular," &
                " abonados.codabonado " &
                " from (((((((((((((((((Abonados left join Empresa on Abonados.Empresa=Empresa.codigoempresa ) " &
                " left join ClientesSinICP on Abonados.empresa=ClientesSinICP.empresa and Abonados.codabonado=ClientesSinICP.Cliente) " &
                " left join Domicilios on Abonados.empresa=Domicilios.empresa and Abonados.Domicilio=Domicilios.Codigo and Abonados.Ciudad=Domicilios.Ciudad ) " &
                " left join Ciudades on Abonados.Empresa=Ciudades.Empresa and Abonados.Ciudad=Ciudades.Codigo ) " &
                " left join Domicilios as DomiciliosTit on Abonados.empresa=DomiciliosTit.empresa and Abonados.CalleTitular=DomiciliosTit.Codigo and Abonados.PoblacionTitular=DomiciliosTit.Ciudad ) " &
                " left join Ciudades as CiudadesTit on Abonados.Empresa=CiudadesTit.Empresa and Abonados.PoblacionTitular=CiudadesTit.Codigo and Abonados.ProvinciaTitular = CiudadesTit.Provincia) " &
                " left join tablaprovincias as provinciasTit on Abonados.empresa = provinciastit.[prov-emp] and Abonados.ProvinciaTitular = provinciastit.[prov-cod] ) " &
                " left join EstructuraTarifasPeajes tar on Abonados.Empresa=tar.empresa and Abonados.TarifaPeaje=tar.Tarifa ) " &
                " left join TensionSuministro on Abonados.empresa=TensionSuministro.Empresa and Abonados.Tensión=TensionSuministro.Codigo) " &
                " left join contadores on Abonados.empresa = Contadores.EMPRESA and abonados.empresa - abonados.empresa +1 = Contadores.tipoaparato and abonados.empresa - abonados.empresa +1 = contadores.claseaparato and contadores.abonado = Abonados.CodAbonado) " &
                " left join propiedades on abonados.empresa = propiedades.empresa and contadores.propiedad = propiedades.codigo) " &
                " left join contadores as contadoresICP on Abonados.empresa = contadoresICP.EMPRESA and abonados.empresa - abonados.empresa +1 = contadoresICP.tipoaparato and abonados.empresa - abonados.empresa +4 = contadoresICP.claseaparato and contadoresICP.abonado = Abonados.CodAbonado) " &
                " left join propiedades as propiedadesICP on abonados.empresa = propiedadesICP.empresa and contadoresICP.propiedad = propiedadesICP.codigo) " &
                " left join (select MAX(fechalectura) as fechalectura, codabonado, empresa from lecturas group by codabonado, empresa) as lectura on LECTURA.Empresa = Abonados.empresa and lectura.codabonado = Abonados.codabonado) " &
                " left join (select Empresa, cliente, SUM(importeCliente) as importe from DerechosMovimientos " &
                " where tipo + '-' + concepto in (select tipo + '-' + concepto from DerechosImportes where ClaveImputacion = 'DEP') group by empresa, cliente) as deposito on Abonados.empresa = deposito.Empresa and Abonados.CodAbonado = deposito.cliente) " &
                " left join (select Empresa, cliente, SUM(potencia) as derechosExtension from DerechosMovimientos " &
                " where tipo + '-' + concepto in (select tipo + '-' + concepto from DerechosImportes where ClaveImputacion = 'EXT') group by empresa, cliente) as extension on Abonados.empresa = extension.Empresa and Abonados.CodAbonado = extension.cliente) " &
                " left join (select Empresa, cliente, SUM(potencia) as derechosAcceso from DerechosMovimientos " &
                " where tipo + '-' + concepto in (select tipo + '-' + concepto from DerechosImportes where ClaveImputacion = 'ACC') group by empresa, cliente) as acceso on Abonados.empresa = acceso.Empresa and Abonados.CodAbonado = acceso.cliente) " &
                " left join (select MAX(fechatraspaso) ultimoMovimineto, CodAbonado, empresa from [ABONADOS HISTORICO] as historico group by empresa, CodAbonado) as historico on Abonados.empresa = historico.empresa and Abonados.CodAbonado = historico.codabonado " &
                " where abonados.empresa=@empresa and isnull(Abonados.Condabo,'')<>'Baja' " & condicion & " order by Abonados.CUPS "
            Dim db As New SqlCommand(sq, Datos.db)
            db.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            ' A timeout of 0 lets the SqlCommand run without limit, because this single query
            ' scans every subscriber with many joins.
            db.CommandTimeout = 0
            Dim da As New SqlDataAdapter(db)
            Dim tb As New DataTable
            da.Fill(tb)

            ' A fresh table is built on every run. The order in which the columns are added here
            ' is their order in the table passed to Rfc4180WriterCV.
            tabla = New DataTable
            tabla.Columns.Add("cups")
            tabla.Columns.Add("nombreEmpresaDistribuidora")
            tabla.Columns.Add("codigoPostalPS")
            tabla.Columns.Add("poblacionPS")
            tabla.Columns.Add("direccionCompletaPS")
            tabla.Columns.Add("presion")
            tabla.Columns.Add("peaje")
            tabla.Columns.Add("caudalMaximo")
            tabla.Columns.Add("fechaUltimaInspeccion")
            tabla.Columns.Add("resultadoInspeccion")
            tabla.Columns.Add("codigoContador")
            tabla.Columns.Add("calibreContador")
            tabla.Columns.Add("tipoContador")
            tabla.Columns.Add("propiedadContador")
            tabla.Columns.Add("telemedida")
            tabla.Columns.Add("fechaUltimoCambioTarifa")
            tabla.Columns.Add("fechaUltimoCambioComercializador")
            tabla.Columns.Add("tipoPerfilConsumo")
            tabla.Columns.Add("informacionImpagos")
            tabla.Columns.Add("tipoIdTitular")
            tabla.Columns.Add("idTitular")
            tabla.Columns.Add("nombreCompletoTitular")
            tabla.Columns.Add("direccionCompletaTitular")
            tabla.Columns.Add("esViviendaHabitual")

            ' With no rows, tabla is still a valid empty table, so the completed handler still
            ' writes the file.
            If tb.Rows.Count = 0 Then
                MessageBox.Show("No hay registros que exportar. El fichero se generará vacío.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                Dim contador As Integer = 1
                For Each r As DataRow In tb.Rows
                    ' The row number is passed as percentProgress and the total as UserState.
                    ' bgDatos_ProgressChanged shows them as "Registro n de m" instead of a
                    ' percentage.
                    bgDatos.ReportProgress(contador, tb.Rows.Count)
                    Dim dr As DataRow
                    dr = tabla.NewRow
                    dr("codigoEmpresaEmisora") = r.Item("distribuidora")
                    dr("cups") = r.Item("CUPS")
                    dr("codigoPostalPS") = r.Item("Distripostal")
                    dr("direccionCompletaPS") = r.Item("direccionPS")
                    dr("poblacionPS") = r.Item("poblacion")
                    Dim dtFA As New Date
                    ' Dates are written as yyyy-MM-dd. A NULL or unparseable date leaves the field
                    ' unset.
                    If Date.TryParse(r.Item("fechaalta").ToString, dtFA) Then dr("fechaAltaSuministro") = Format(dtFA, "yyyy-MM-dd")
                    dr("tarifaEnVigor") = r.Item("tarifa")
                    Dim tension As String = ""
                    ' Descriptions of two non-space characters or fewer are kept as they are, and
                    ' an empty description gives an empty tension. Longer ones go through the
                    ' trimming below, where the spaces removed by Replace never count toward the
                    ' length.
                    If r.Item("tension").ToString <> "" Then
                        tension = CStr(r.Item("tension"))
                        If tension.ToString().Replace(" ", "").Length > 2 Then
                            Dim tensionAux As Double = 0
                            ' With a one-character suffix, up to three characters before it are kept
                            ' ("230V" gives "230"). When the last character is a digit, the last
                            ' three are kept ("Baja 400" gives "400"). If the kept part does not
                            ' parse as a number, tension is left empty.
                            If Not IsNumeric(tension.ToString.Substring(tension.ToString.Length - 1, 1)) Then
                                ' For a short description such as "23V", longitud is 3, so the
                                ' start is Max(-1,0)=0 and the count is Min(2,3)=2, giving "23".
                                ' The Max and Min calls keep Substring inside the string when
                                ' fewer than four characters remain.
                                Dim longitud As Integer = r.Item("tension").ToString().Replace(" ", "").Length
                                If Double.TryParse(r.Item("tension").ToString.Replace(" ", "").Substring(Math.Max(longitud - 4, 0), Math.Min(longitud - 1, 3)), tensionAux) Then
                                    tension = r.Item("tension").ToString.Replace(" ", "").Substring(Math.Max(longitud - 4, 0), Math.Min(longitud - 1, 3))
                                Else
                                    tension = ""
                                End If
                            Else
                                Dim longitud As Integer = r.Item("tension").ToString().Replace(" ", "").Length
                                ' Here the last character is a digit, so exactly the last three
                                ' characters are tested. Descriptions of more than two characters
                                ' always have at least three, so Substring stays in range.
                                If Double.TryParse(r.Item("tension").ToString.Replace(" ", "").Substring(longitud - 3, 3), tensionAux) Then
                                    tension = r.Item("tension").ToString.Replace(" ", "").Substring(longitud - 3, 3)
                                Else
                                    tension = ""
                                End If
                            End If  'Caso 130V, 230 V o 400V
                        End If

                    End If
                    dr("tension") = tension
                    dr("potenciaMaximaBIEEnW") = r.Item("potenciaMaxima")
                    dr("potenciaMaximaAPMEnW") = r.Item("potenciaMaxima")
                    ' The class is taken from pckw_ab, not from the potenciaMaxima value used in
                    ' the two columns above.
                    dr("clasificacionPS") = getClasificacion(r.Item("pckw_ab").ToString)
                    ' Gives 1 when tieneICP finds a matching device and 0 otherwise, including
                    ' when that query fails.
                    dr("disponibilidadICP") = IIf(tieneICP(CStr(r.Item("codabonado"))), 1, 0)
                    dr("tipoPerfilConsumo") = ""
                    dr("valorDerechosExtensionEnW") = r.Item("derechosExtension")
                    dr("valorDerechosAccesoEnW") = r.Item("derechosAcceso")
                    ' Only the first letter of the ownership description matters: "E" in either
                    ' case gives "E", and any other non-empty text gives "T". An empty description
                    ' leaves the field unset.
                    If r.Item("propiedadEquipo").ToString <> "" Then
                        If r.Item("propiedadEquipo").ToString.ToUpper.Substring(0, 1) = "E" Then
                            dr("propiedadEquipoMedida") = "E"
                        Else
                            dr("propiedadEquipoMedida") = "T"
                        End If
                    End If
                    If r.Item("propiedadICP").ToString <> "" Then
                        If r.Item("propiedadICP").ToString.ToUpper.Substring(0, 1) = "E" Then
                            dr("propiedadICP") = "E"
                        Else
                            dr("propiedadICP") = "T"
                        End If
                    End If
                    ' The six contracted powers arrive from SQL already multiplied by 1000 and
                    ' joined with ';' in P1 to P6 order.
                    dr("potenciasContratadasEnW") = r.Item("potencias")
                    Dim dt As New Date
                    If Date.TryParse(r.Item("ultimoMovimineto").ToString, dt) Then dr("fechaUltimoMovimientoContrato") = Format(dt, "yyyy-MM-dd")
                    dr("fechaUltimoCambioComercializador") = getFUCC(CStr(r.Item("codabonado")))
                    dr("fechaLimiteDerechosReconocidos") = ""
                    Dim dtFL As New Date
                    If Date.TryParse(r.Item("fechalectura").ToString, dtFL) Then dr("fechaUltimaLectura") = Format(dtFL, "yyyy-MM-dd")
                    dr("importeImpagosEnEuros") = 0
                    ' The comma is swapped for a point so the amount is written with a point as
                    ' the decimal separator whatever the text form coming from the row.
                    dr("importeDepositoGarantia") = r.Item("depositoGarantia").ToString.Replace(",", ".")
                    ' Only identifiers longer than seven characters are typed and copied. A
                    ' leading digit gives "DNI" and anything else gives "CIF". Shorter or empty
                    ' NIFs leave both fields blank, but the row is still exported.
                    If r.Item("NIF").ToString <> "" And r.Item("NIF").ToString.Length > "7" Then
                        If IsNumeric(r.Item("NIF").ToString.Substring(0, 1)) Then
                            dr("tipoIdTitular") = "DNI"
                        Else
                            dr("tipoIdTitular") = "CIF"
                        End If
                        dr("idTitular") = r.Item("NIF")
                    End If
                    dr("nombreCompletoTitular") = r.Item("nombretitular")
                    dr("direccionCompletaTitular") = r.Item("direccionTitular")
                    dr("esViviendaHabitual") = ""
                    tabla.Rows.Add(dr)
                    contador = contador + 1
                Next
            End If
        Catch ex As Exception
            ' Clearing the table is how the completed handler learns that DoWork failed, since the
            ' exception is handled here and never reaches e.Error.
            tabla = Nothing
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread and shows the row number and total sent by ReportProgress.
    ''' </summary>
    Private Sub bgDatos_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgDatos.ProgressChanged
        Try
            lblInfoDatos.Text = "... Registro " & e.ProgressPercentage & " de " & e.UserState & " ..."
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after DoWork ends. It writes the CSV and then either starts the next
    ''' chained export or closes the progress panel.
    ''' </summary>
    Private Sub bgDatos_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgDatos.RunWorkerCompleted
        Try
            If tabla IsNot Nothing Then
                lblInfoDatos.Text = "... Generando fichero ..."

                ficheroDatos = ""
                If todos = True Then
                    ' Chained runs write into the FicherosSIPS folder that btnGenerarTodos_Click
                    ' creates. Single runs write into the application folder. The name carries
                    ' only the day, so a second run on the same day overwrites the file, since
                    ' append is False.
                    ficheroDatos = AppPath(True) & "FicherosSIPS\" & Now.ToString("yyyy-MM-dd") & "_gas_sips.csv"
                Else
                    ficheroDatos = AppPath(True) & Now.ToString("yyyy-MM-dd") & "_gas_sips.csv"
                End If


                ' Encoding.UTF8 makes the StreamWriter write a byte-order mark at the start of the
                ' file.
                Using writer As New StreamWriter(ficheroDatos, False, System.Text.Encoding.UTF8)
                    Rfc4180WriterCV.WriteDataTable(tabla, writer, True)
                End Using
                lblInfoDatos.Text = "Completado"
                cargandoDatos.Visible = False

                ' In the chain, consumption starts only after the data file is written, and LOPD
                ' only after consumption. Each worker is created here so the three never run at
                ' once.
                If todos = True Then
                    lblInfoConsumos.Text = "... Obteniendo información ..."
                    cargandoConsumos.Visible = True
                    lblInfoConsumos.Visible = True

                    bgConsumos = New BackgroundWorker()
                    bgConsumos.WorkerReportsProgress = True
                    bgConsumos.RunWorkerAsync()
                Else
                    ' The panel closes only when neither the data nor the consumption spinner is
                    ' visible. This lets a single run that overlaps another leave the panel up
                    ' until both finish.
                    If cargandoDatos.Visible = False And cargandoConsumos.Visible = False Then
                        pnlProgreso.Visible = False
                        MessageBox.Show("Proceso completado", "Welnerio")
                    End If
                End If

            Else
                ' Failure path: nothing is written. In chained mode the chain stops here, so the
                ' buttons disabled by btnGenerarTodos_Click are re-enabled.
                lblInfoDatos.Text = ""
                lblInfoDatos.Visible = False
                cargandoDatos.Visible = False
                If cargandoDatos.Visible = False And cargandoConsumos.Visible = False Then pnlProgreso.Visible = False
                If todos = True Then habilitarBotones()
            End If

        Catch ex As Exception
            If todos = True Then habilitarBotones()
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
#End Region

#Region "Generar Consumos"
    ''' <summary>
    ''' Generates only the consumption CSV, in the application folder. It follows the same panel and
    ''' label rules as btnDatos_Click.
    ''' </summary>
    Private Sub btnConsumos_Click(sender As Object, e As EventArgs) Handles btnConsumos.Click
        Try
            If MessageBox.Show("¿Desea crear ahora el fichero de Consumos?", "Welnerio", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Cancel Then Exit Sub
            todos = False
            If pnlProgreso.Visible = False Then
                lblInfoDatos.Text = ""
                lblInfoLOPD.Text = ""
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
    ''' Runs on the worker thread. It lists active subscribers and then runs one invoice query per
    ''' subscriber, adding one CSV row per billed reading, so the output can have many rows for each
    ''' supply point.
    ''' </summary>
    Private Sub bgConsumos_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgConsumos.DoWork
        Try

            Dim condicion As String = ""
            If chkAutorizacion.Checked = False Then
                condicion = " and isnull(Abonados.AutorizacionWeb,'')<>'N' "
            End If

            ' Uses the same activity and authorisation filter as the data export, so both files
            ' cover the same subscribers.
            Dim sql As String = "select codabonado, cups from abonados where abonados.empresa=@empresa and isnull(Abonados.Condabo,'')<>'Baja' " & condicion & " "
            Dim db As New SqlCommand(sql, Datos.db)
            db.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            db.CommandTimeout = 0
            Dim da As New SqlDataAdapter(db)
            Dim tb As New DataTable
            da.Fill(tb)

            tablaConsumos = New DataTable
            tablaConsumos.Columns.Add("cups")
            tablaConsumos.Columns.Add("fechaInicioConsumo")
            tablaConsumos.Columns.Add("fechaFinConsumo")
            tablaConsumos.Columns.Add("consumoEnKWh")
            tablaConsumos.Columns.Add("caudalMedioEnKWhd")
            tablaConsumos.Columns.Add("caudalMinimo")
            tablaConsumos.Columns.Add("caudalMaximo")
            tablaConsumos.Columns.Add("porcentajeConsumoNocturno")

            If tb.Rows.Count = 0 Then
                MessageBox.Show("No hay registros que exportar. El fichero se generará vacío.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                Dim contador As Integer = 1
                For Each r As DataRow In tb.Rows
                    ' With the current year Y and month M, the filter keeps readings from Y in
                    ' months up to M, all of Y-1, and Y-2 in months after M. That always makes 24
                    ' calendar months ending with the current month. Only invoices with a reading
                    ' date and a non-negative amount are kept, newest first. The year and month
                    ' are put into the SQL text as numbers, while the company and subscriber are
                    ' parameters.
                    Dim sql2 As String = "Select recibografico.cups,tar.Descripcion as tarifa,ReciboGrafico.FechaLectura, ReciboGrafico.fechalecturaAnt as fechaInicio, " &
                   " ((convert(nvarchar(20),isnull(FacturaPeaje.totconsumoP1,0)))+ ';' +(convert(nvarchar(20),isnull(FacturaPeaje.totconsumoP2,0)))+ ';' +(convert(nvarchar(20),isnull(FacturaPeaje.totconsumoP3,0)))+ ';' +(convert(nvarchar(20),isnull(FacturaPeaje.totconsumoP4,0)))+ ';' +(convert(nvarchar(20),isnull(FacturaPeaje.totconsumoP5,0)))+ ';' +(convert(nvarchar(20),isnull(FacturaPeaje.totconsumoP6,0)))) as consumoActiva, " &
                   " ((convert(nvarchar(20),isnull(FacturaPeaje.TotConsumoReacP1,0)))+ ';' +(convert(nvarchar(20),isnull(FacturaPeaje.TotConsumoReacP2,0)))+ ';' +(convert(nvarchar(20),isnull(FacturaPeaje.TotConsumoReacP3,0)))+ ';' +(convert(nvarchar(20),isnull(FacturaPeaje.TotConsumoReacP4,0)))+ ';' +(convert(nvarchar(20),isnull(FacturaPeaje.TotConsumoReacP5,0)))+ ';' +(convert(nvarchar(20),isnull(FacturaPeaje.TotConsumoReacP6,0)))) as consumoReactiva, " &
                   " ((convert(nvarchar(20),isnull(FacturaPeaje.LecturaMaxP1,0)))+ ';' +(convert(nvarchar(20),isnull(FacturaPeaje.LecturaMaxP2,0)))+ ';' +(convert(nvarchar(20),isnull(FacturaPeaje.LecturaMaxP3,0)))+ ';' +(convert(nvarchar(20),isnull(FacturaPeaje.LecturaMaxP4,0)))+ ';' +(convert(nvarchar(20),isnull(FacturaPeaje.LecturaMaxP5,0)))+ ';' +(convert(nvarchar(20),isnull(FacturaPeaje.LecturaMaxP6,0)))) as potenciaDemandada                  from FacturaPeaje  inner join ReciboGrafico on FActuraPeaje.empresa=Recibografico.empresa and facturapeaje.codabonado=recibografico.codabonado and facturapeaje.año=recibografico.añolectura and Facturapeaje.mes=recibografico.bimlectura and facturapeaje.numfactura=recibografico.numfactura " &
                   " left join EstructuraTarifasPeajes tar on ReciboGrafico.Empresa = tar.Empresa and ReciboGrafico.Tarifa = tar.Tarifa                  where(FacturaPeaje.empresa = @empresa And FacturaPeaje.CodAbonado = @abonado And ReciboGrafico.FechaLectura Is Not null And ReciboGrafico.importe >= 0) " &
                   " and ((year(ReciboGrafico.FechaLectura)= " & Now.Year & " and month(ReciboGrafico.FechaLectura)<=" & Now.Month & ") " &
                   " or year(ReciboGrafico.FechaLectura)= " & (Now.Year - 1) & " " &
                   " or (year(ReciboGrafico.fechalectura)=" & (Now.Year - 2) & " and month(ReciboGrafico.FechaLectura)>" & Now.Month & ")) " &
                   " and ReciboGrafico.empresa= @empresa " &
                   " order by ReciboGrafico.FechaLectura desc "

                    Dim db2 As New SqlCommand(sql2, Datos.db)
                    db2.Parameters.AddWithValue("@empresa", CodigoEmpresa)
                    db2.Parameters.AddWithValue("@abonado", r.Item("codabonado"))
                    db2.CommandTimeout = 0
                    Dim da2 As New SqlDataAdapter(db2)
                    Dim tb2 As New DataTable
                    da2.Fill(tb2)
                    ' Progress counts subscribers, not invoice rows, and is reported after that
                    ' subscriber's query finishes.
                    bgConsumos.ReportProgress(contador, tb.Rows.Count)

                    If tb2.Rows.Count > 0 Then
                        For Each r2 As DataRow In tb2.Rows
                            Dim dr As DataRow
                            dr = tablaConsumos.NewRow
                            ' The CUPS comes from the outer subscriber row, so every reading row
                            ' carries the supply point it was queried for.
                            dr("cups") = r.Item("cups")
                            Dim dtFL As New Date
                            If Date.TryParse(r2.Item("fechaLectura").ToString(), dtFL) Then dr("fechaFinConsumo") = Format(dtFL, "yyyy-MM-dd")

                            Dim dtFIC As New Date
                            If Date.TryParse(r2.Item("fechaInicio").ToString, dtFIC) Then dr("fechaInicioConsumo") = Format(dtFIC, "yyyy-MM-dd")
                            dr("tarifaATR") = r2.Item("tarifa")
                            dr("consumoEnergiaActivaEnKWh") = r2.Item("consumoActiva")
                            dr("consumoEnergiaReactivaEnKVAR") = r2.Item("consumoReactiva")
                            dr("potenciaDemandadaEnW") = r2.Item("potenciaDemandada")
                            tablaConsumos.Rows.Add(dr)
                        Next
                    End If

                    contador = contador + 1
                Next
            End If
        Catch ex As Exception
            ' Clearing the table makes bgConsumos_RunWorkerCompleted skip writing and, in chained
            ' mode, re-enable the buttons.
            tablaConsumos = Nothing
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub bgConsumos_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgConsumos.ProgressChanged
        Try
            lblInfoConsumos.Text = "... Registro " & e.ProgressPercentage & " de " & e.UserState & " ..."
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the consumption CSV on the UI thread and, in the chain, starts the holders export
    ''' next.
    ''' </summary>
    Private Sub bgConsumos_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgConsumos.RunWorkerCompleted
        Try
            If tablaConsumos IsNot Nothing Then
                lblInfoConsumos.Text = "... Generando fichero ..."

                ficheroConsumos = ""
                If todos = True Then
                    ficheroConsumos = AppPath(True) & "FicherosSIPS\" & Now.ToString("yyyy-MM-dd") & "_gas_consumos.csv"
                Else
                    ficheroConsumos = AppPath(True) & Now.ToString("yyyy-MM-dd") & "_gas_consumos.csv"
                End If

                Using writer As New StreamWriter(ficheroConsumos, False, System.Text.Encoding.UTF8)
                    Rfc4180WriterCV.WriteDataTable(tablaConsumos, writer, True)
                End Using
                lblInfoConsumos.Text = "Completado"
                cargandoConsumos.Visible = False

                ' LOPD runs only after the consumption file exists, so by the time the chain
                ' reaches the zip all three paths have been set by this run.
                If todos = True Then
                    lblInfoLOPD.Text = "... Obteniendo información ..."
                    cargandoLOPD.Visible = True
                    lblInfoLOPD.Visible = True

                    bgLOPD = New BackgroundWorker()
                    bgLOPD.WorkerReportsProgress = True
                    bgLOPD.RunWorkerAsync()
                Else
                    If cargandoDatos.Visible = False And cargandoConsumos.Visible = False Then
                        pnlProgreso.Visible = False
                        MessageBox.Show("Proceso completado", "Welnerio")
                    End If
                End If
            Else
                lblInfoConsumos.Text = ""
                lblInfoConsumos.Visible = False
                cargandoConsumos.Visible = False
                If cargandoDatos.Visible = False And cargandoConsumos.Visible = False Then pnlProgreso.Visible = False
                If todos = True Then habilitarBotones()
            End If
        Catch ex As Exception
            If todos = True Then habilitarBotones()
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
#End Region

#Region "Generar LOPD"
    ''' <summary>
    ''' Lists holders whose AutorizacionWeb is exactly 'N'. These are the subscribers the other two
    ''' exports leave out when the authorisation box is unchecked. DISTINCT on NIF and name gives
    ''' one row per holder, even one with several supply points.
    ''' </summary>
    Private Sub bgLOPD_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgLOPD.DoWork
        Try

            ' fechaEjercicio is selected as a constant NULL, so the TryParse below always fails
            ' and fechaEjercicioDerecho is written empty.
            Dim sql As String = "select distinct NIF, nombretitular, null as fechaEjercicio from abonados where abonados.empresa=@empresa and isnull(Abonados.Condabo,'')<>'Baja' and isnull(Abonados.AutorizacionWeb,'')='N'"
            Dim db As New SqlCommand(sql, Datos.db)
            db.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            db.CommandTimeout = 0
            Dim da As New SqlDataAdapter(db)
            Dim tb As New DataTable
            da.Fill(tb)


            tablaLOPD = New DataTable
            tablaLOPD.Columns.Add("tipoIdTitular")
            tablaLOPD.Columns.Add("idTitular")
            tablaLOPD.Columns.Add("nombreCompletoTitular")
            tablaLOPD.Columns.Add("fechaEjercicioDerecho")
            tablaLOPD.Columns.Add("observaciones")

            ' With the box checked the other exports included these holders, so the list is
            ' written empty even when the query returned rows.
            If chkAutorizacion.Checked = True Or tb.Rows.Count = 0 Then
                MessageBox.Show("No hay registros que exportar. El fichero se generará vacío.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                Dim contador As Integer = 1
                For Each r As DataRow In tb.Rows
                    bgLOPD.ReportProgress(contador, tb.Rows.Count)
                    Dim dr As DataRow
                    dr = tablaLOPD.NewRow
                    ' Uses the same NIF rule as the data export, but a holder with an empty NIF or
                    ' one of seven characters or fewer is skipped entirely rather than written
                    ' with a blank id.
                    If r.Item("NIF").ToString <> "" And r.Item("NIF").ToString.Length > "7" Then
                        If IsNumeric(r.Item("NIF").ToString.Substring(0, 1)) Then
                            dr("tipoIdTitular") = "DNI"
                        Else
                            dr("tipoIdTitular") = "CIF"
                        End If
                        dr("idTitular") = r.Item("NIF")
                    Else
                        Continue For
                    End If
                    dr("nombreCompletoTitular") = r.Item("nombreTitular")
                    Dim dt As New Date
                    If Date.TryParse(r.Item("fechaEjercicio").ToString, dt) Then dr("fechaEjercicioDerecho") = Format(dt, "yyyy-MM-dd")
                    dr("observaciones") = ""
                    tablaLOPD.Rows.Add(dr)
                    contador = contador + 1
                Next
            End If

        Catch ex As Exception
            ' Clearing the table makes bgLOPD_RunWorkerCompleted skip the file, the zip and the
            ' upload.
            tablaLOPD = Nothing
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub bgLOPD_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgLOPD.ProgressChanged
        Try
            lblInfoLOPD.Text = "... Registro " & e.ProgressPercentage & " de " & e.UserState & " ..."
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Last step of both the single LOPD run and the chain. Only in the chain does it go on to zip
    ''' and upload the three files.
    ''' </summary>
    Private Sub bgLOPD_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgLOPD.RunWorkerCompleted
        Try
            If tablaLOPD IsNot Nothing Then

                lblInfoLOPD.Text = "... Generando fichero ..."

                ficheroLOPD = ""
                If todos = True Then
                    ficheroLOPD = AppPath(True) & "FicherosSIPS\" & Now.ToString("yyyy-MM-dd") & "_gas_lopd.csv"
                Else
                    ficheroLOPD = AppPath(True) & Now.ToString("yyyy-MM-dd") & "_gas_lopd.csv"
                End If

                Using writer As New StreamWriter(ficheroLOPD, False, System.Text.Encoding.UTF8)
                    Rfc4180WriterCV.WriteDataTable(tablaLOPD, writer, True)
                End Using
                lblInfoLOPD.Text = "Completado"
                cargandoLOPD.Visible = False

                ' The zip and upload run only at the end of the chain, once the other two spinners
                ' are hidden. btnGenerarTodos is re-enabled here, or by habilitarBotones when a step
                ' of the chain fails, because the chain is the only path that disables it.
                If cargandoDatos.Visible = False And cargandoConsumos.Visible = False Then
                    pnlProgreso.Visible = False
                    If todos = True Then
                        comprimirFicherosYenviar()
                        btnGenerarTodos.Enabled = True
                    End If
                    btnDatos.Enabled = True
                    btnConsumos.Enabled = True
                    btnLOPD.Enabled = True
                    ' A failed upload shows its own error inside subirFichero, and enviado then
                    ' stays False, so the completion message is shown only for single runs or a
                    ' successful upload.
                    If todos = False Or enviado = True Then MessageBox.Show("Proceso completado", "Welnerio")
                End If
            Else
                lblInfoLOPD.Text = ""
                lblInfoLOPD.Visible = False
                cargandoLOPD.Visible = False
                If cargandoDatos.Visible = False And cargandoConsumos.Visible = False Then pnlProgreso.Visible = False
                If todos = True Then habilitarBotones()
            End If
        Catch ex As Exception
            If todos = True Then habilitarBotones()
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub btnLOPD_Click(sender As Object, e As EventArgs) Handles btnLOPD.Click
        Try
            If MessageBox.Show("¿Desea crear ahora el fichero LOPD?", "Welnerio", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Cancel Then Exit Sub
            todos = False
            If pnlProgreso.Visible = False Then
                lblInfoDatos.Text = ""
                lblInfoConsumos.Text = ""
            End If
            pnlProgreso.Visible = True

            lblInfoLOPD.Text = "... Obteniendo información ..."
            cargandoLOPD.Visible = True
            lblInfoLOPD.Visible = True

            bgLOPD = New BackgroundWorker()
            bgLOPD.WorkerReportsProgress = True
            bgLOPD.RunWorkerAsync()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
#End Region

#Region "Todos"
    ''' <summary>
    ''' Starts the chain: data, then consumption, then holders, then zip and upload. Every button is
    ''' disabled until the last completed handler or habilitarBotones turns them back on.
    ''' </summary>
    Private Sub btnGenerarTodos_Click(sender As Object, e As EventArgs) Handles btnGenerarTodos.Click
        Try
            If MessageBox.Show("¿Desea crear ahora todos los ficheros y enviarlos al Portal Sige?", "Welnerio", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Cancel Then Exit Sub
            todos = True
            pnlProgreso.Visible = True
            btnGenerarTodos.Enabled = False
            btnDatos.Enabled = False
            btnConsumos.Enabled = False
            btnLOPD.Enabled = False

            ' CreateDirectory does nothing when the folder already exists, so repeated runs reuse
            ' it.
            Directory.CreateDirectory(AppPath(True) & "FicherosSIPS")

            lblInfoDatos.Text = "... Obteniendo información ..."
            cargandoDatos.Visible = True
            lblInfoDatos.Visible = True

            bgDatos = New BackgroundWorker()
            bgDatos.WorkerReportsProgress = True
            bgDatos.RunWorkerAsync()


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Re-enables every button. It is called when a chained step fails, since the chain is then
    ''' abandoned midway.
    ''' </summary>
    Private Sub habilitarBotones()
        btnGenerarTodos.Enabled = True
        btnDatos.Enabled = True
        btnConsumos.Enabled = True
        btnLOPD.Enabled = True
    End Sub

    ''' <summary>
    ''' Zips the three CSVs written by this chain run and uploads the zip. It must run only after
    ''' all three completed handlers have set ficheroDatos, ficheroConsumos and ficheroLOPD.
    ''' </summary>
    Private Sub comprimirFicherosYenviar()
        Try
            ' Reset first so that an early exit or an exception leaves the upload marked as not
            ' sent.
            enviado = False
            codempresa = getCodEmpresa()
            ' InputBox returns "" on Cancel, and then nothing is zipped or sent.
            If codempresa = "" Then codempresa = InputBox("No se ha encontrado el código de distribuidora. Por favor, indíquelo a continuación ", "Welnerio", "0000")
            If codempresa = "" Then Exit Sub

            Dim directorio As String = AppPath(True) & "FicherosSIPS"
            Dim di As New DirectoryInfo(directorio)

            ' Passing "" as the directory in the archive puts each CSV at the root of the zip
            ' under its own file name.
            Dim zip As New ZipFile
            zip.AddFile(ficheroDatos, "")
            zip.AddFile(ficheroConsumos, "")
            zip.AddFile(ficheroLOPD, "")

            ' Any zip left from an earlier run under the same code is deleted before Save writes a
            ' new one.
            If System.IO.File.Exists(AppPath(True) & "FicherosSIPS\" & codempresa & "_CNMC.zip") Then System.IO.File.Delete(AppPath(True) & "FicherosSIPS\" & codempresa & "_CNMC.zip")

            zip.Save(AppPath(True) & "FicherosSIPS\" & codempresa & "_CNMC.zip")

            ' The upload counts as sent only when subirFichero returns an empty string. Any error
            ' message it returns leaves enviado False.
            enviado = (subirFichero(AppPath(True) & "FicherosSIPS\" & codempresa & "_CNMC.zip", FTP & "/" & codempresa & "_CNMC.zip", FTP) = "")

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
#End Region

#Region "FTP"
    ''' <summary>
    ''' Uploads one local file to the FTP URI in destino, with binary transfer, active mode
    ''' (UsePassive False) and no kept-alive connection. It returns String.Empty on success. On
    ''' failure it shows the error and returns its message, which callers test to tell the two
    ''' apart.
    ''' </summary>
    Public Function subirFichero(ByVal RutaLocal As String, ByVal destino As String, ByVal dir As String) As String
        Try
            Dim fichero As New System.IO.FileInfo(RutaLocal)
            Dim remotefile = destino
            Dim request As Net.FtpWebRequest = Net.FtpWebRequest.Create(New Uri(destino))

            request.Credentials = New Net.NetworkCredential(UserFTP, PassFTP)
            request.KeepAlive = False
            request.UsePassive = False
            request.Method = Net.WebRequestMethods.Ftp.UploadFile
            request.UseBinary = True
            ' The declared length is the local file size, so the server expects exactly the bytes
            ' streamed below.
            request.ContentLength = fichero.Length

            Dim bufferLength As Integer = 2048
            Dim buffer As Byte() = New Byte(bufferLength) {}
            Dim content As Integer

            Using fs As FileStream = fichero.OpenRead()
            Using stream As Stream = request.GetRequestStream()
            ' The file is copied in chunks of at most bufferLength bytes. The loop ends when Read
            ' returns 0 at end of file, and each Write sends only the bytes just read.
            content = fs.Read(buffer, 0, bufferLength)

            While (content <> 0)
                stream.Write(buffer, 0, content)
                content = fs.Read(buffer, 0, bufferLength)
            End While

            stream.Close()
            fs.Close()
            End Using
            End Using

            Return String.Empty
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return ex.Message
        End Try
    End Function
#End Region

End Class
