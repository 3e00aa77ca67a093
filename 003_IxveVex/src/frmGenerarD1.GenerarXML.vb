' Generates D1 change notifications for the grid rows the user has selected, driven entirely by
' the generate button handler. It checks the form inputs, keeps the selected rows that are billed
' (or all of them when ChkOmitir is checked), and reads the company's FTP settings. When an FTP
' path exists, it rebuilds a per-company, per-user work table and four CSV files that must stay
' open until all rows are processed. Each row then passes a state-precedence check and has its
' counter state updated, gets an optional XML file, and gets its state recorded in
' EstadoTelegestionCUPS. It may also have its billing period changed. The CSVs are closed and
' uploaded, and frmFTPBloque is opened with the shared TablaXML and TipoOperacion values set
' first.
Imports System.IO
Imports System.Data.SqlClient
Imports WinSCP
Imports System.Xml
Imports Ionic.Zip
Imports System.Text

Partial Public Class frmGenerarD1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The whole handler runs inside one Try whose Finally closes the four form-level CSV writers.
    ''' They are therefore released on every exit path, including the early returns and any
    ''' exception.
    ''' </summary>
    Private Sub btnGenerar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGenerar.Click
        Try
            Dim TmptablaFTP As String
            ' Having no state selected, or no period type when one is required, ends the handler
            ' silently without any message.
            If cbEstado.SelectedIndex = -1 Then Return
            ' The planned change date is mandatory only while its picker is visible.
            If dtPFechaCambio.Visible Then
                If dtPFechaCambio.Text = "" Then
                    MessageBox.Show("Debe introducir la Fecha Prevista de Cambio")
                    dtPFechaCambio.Focus()
                    Exit Sub
                End If
            End If
            If chkMantenerPer.Checked = False AndAlso cbTipoPer.Visible AndAlso cbTipoPer.SelectedIndex = -1 Then
                Return
            End If
            pnlProceso.Visible = True
            pnlProceso.BringToFront()
            pnlProceso.Refresh()
            ' Navigation buttons are enabled again only when navegarPor is set.
            If navegarPor Then
                Primero.Enabled = True
                Anterior.Enabled = True
                Siguiente.Enabled = True
                Ultimo.Enabled = True
            End If

            Dim dt As New DataTable
            Dim dtEstadoTelegestion As New DataTable
            ' The state code is the first two characters of the combo text, so an entry that
            ' starts with "01" gives estado "01". The text must be at least two characters long.
            Dim estado As String = cbEstado.Text.Substring(0, 2)
            ' A snapshot of every telegestion state row for the company is loaded once. Both the
            ' precedence checks and the insert-or-update decision read it later.
            sSql = "Select * FROM EstadoTelegestionCUPS WHERE Empresa=@Empresa"
            cmdBuscar.CommandText = sSql
            daBuscar = New SqlDataAdapter(cmdBuscar)
            Dim cbBuscar As New SqlCommandBuilder(daBuscar)
            cbBuscar.GetInsertCommand()
            daBuscar.Fill(dtEstadoTelegestion)

            ' Clone copies only the columns of dtDatos, so dt starts empty and receives only the
            ' rows imported below.
            dt = dtDatos.Clone
            For Each fila In gridDatos.SelectedRows
                Dim row As DataRowView = gridDatos.Item(fila)
                ' A selected row is kept if its Facturado value is "1". When ChkOmitir is checked,
                ' every selected row is kept whatever its billing state.
                If ChkOmitir.Checked OrElse row("Facturado").ToString = "1" Then
                    Dim f = row.Row
                    dt.ImportRow(f)
                End If

            Next
            ' When nothing survives the filter, the panels are hidden and the handler stops before
            ' any FTP, file or database work is done.
            If dt.Rows.Count = 0 Then
                MessageBox.Show("No se seleccionó ningún registro facturado", "Welnerio")
                pnlXML.Visible = False
                pnlProceso.Visible = False
                Cursor = Cursors.Default
                Exit Sub
            End If

            ' FTP settings come from the empresa row of the current company. Each NULL column
            ' becomes an empty string, and an empty rutaFtp is what later turns off the whole CSV
            ' and FTP branch.
            Dim cmdDatosFtp As New SqlCommand("Select RutaFtp,ServidorFtp,Usuarioftp,PasswordFTP from empresa where codigoempresa=@Empresa", db)
            cmdDatosFtp.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
            cmdDatosFtp.CommandTimeout = 0
            Dim daFtp As New SqlDataAdapter(cmdDatosFtp)
            Dim dtFtp As New DataTable
            daFtp.Fill(dtFtp)

            If dtFtp.Rows.Count <> 0 Then
                If dtFtp.Rows(0)("RutaFtp") IsNot DBNull.Value Then
                    rutaFtp = dtFtp.Rows(0)("RutaFtp")
                Else
                    rutaFtp = ""
                End If
                If dtFtp.Rows(0)("ServidorFtp") IsNot DBNull.Value Then
                    servidorFtp = dtFtp.Rows(0)("ServidorFtp")
                Else
                    servidorFtp = ""
                End If
                If dtFtp.Rows(0)("Usuarioftp") IsNot DBNull.Value Then
                    UsuarioFtp = dtFtp.Rows(0)("Usuarioftp")
                Else
                    UsuarioFtp = ""
                End If
                If dtFtp.Rows(0)("PasswordFTP") IsNot DBNull.Value Then
                    PasswordFTP = dtFtp.Rows(0)("PasswordFTP")
                Else
                    PasswordFTP = ""
                End If
            Else
                rutaFtp = ""
                servidorFtp = ""
            End If

            If rutaFtp <> "" Then
                ' The work table name joins a fixed prefix, the trimmed company code and the user
                ' code. For example, company 5 and user ADM give TmpGenerarD15ADM, so concurrent
                ' users of different companies get separate tables.
                TmpTablaFtp = "TmpGenerarD1" & CodigoEmpresa.Trim & CodigoUsuario.Trim

                ' Dropping first guarantees a fresh, empty table. The error raised when the table
                ' does not exist yet is swallowed so that the first run can still go on.
                Try
                    cmdFtp = New SqlCommand("Drop table " & TmpTablaFtp & " ", db)
                    cmdFtp.ExecuteNonQuery()
                Catch ex As Exception

                End Try

                cmdFtp = New SqlCommand("Create table " & TmpTablaFtp & " (UrlFTP nvarchar(250),RutaRemota nvarchar(250),RutaLocal nvarchar(250), UsuarioFTP nvarchar(250), PasswordFTP nvarchar(250),CodigoSolicitud nvarchar(250),REEEEmisora nvarchar(250),REEEDestino nvarchar(250),CUPS nvarchar(250),CodigoProceso nvarchar(250),CodigoPaso nvarchar(250),SecuenciaSolicitud nvarchar(250))", db)
                cmdFtp.ExecuteNonQuery()


                ' Filling from the empty table gives dtSubirFtp its column schema, and the command
                ' builder creates the INSERT used to write rows back to it. dtSubirFtp is later
                ' passed to GuardarArchivoCV for each generated XML.
                cmdSubirFtp = New SqlCommand("Select * from " & TmpTablaFtp & "", db)
                daSubirFtp = New SqlDataAdapter(cmdSubirFtp)
                dtSubirFtp = New DataTable
                daSubirFtp.Fill(dtSubirFtp)
                cbSubirFTP = New SqlCommandBuilder(daSubirFtp)
                daSubirFtp.InsertCommand = cbSubirFTP.GetInsertCommand()

                RutaCSVStep = AppPath(False) + "\solicitudstepD1.csv"
                RutaCSV = AppPath(False) + "\solicitudD1.csv"
                RutaCSVStepModif = AppPath(False) + "\solicitudstepD1Modif.csv"
                RutaCSVModif = AppPath(False) + "\solicitudD1Modif.csv"

                ' Any CSV left over from an earlier run is deleted so that each file starts from
                ' its header line.
                If Dir(RutaCSVStep) <> "" Then Kill(RutaCSVStep)
                If Dir(RutaCSV) <> "" Then Kill(RutaCSV)
                If Dir(RutaCSVStepModif) <> "" Then Kill(RutaCSVStepModif)
                If Dir(RutaCSVModif) <> "" Then Kill(RutaCSVModif)

                oSWCSVStep = New StreamWriter(RutaCSVStep)
                oSWCSVStepModif = New StreamWriter(RutaCSVStepModif)
                oSWCSV = New StreamWriter(RutaCSV)
                oSWCSVModif = New StreamWriter(RutaCSVModif)

                ' Each header is a semicolon-separated column list, and the Modif files share
                ' their headers with the main files.
                LineaCSVStep = "idSolicitudStep;idSolicitud;FechaUploadSolicitudStep;CodigoREEEmpresaEmisora;CodigoREEEmpresaDestino;CodigoDelProceso;CodigoDePaso;SecuencialDeSolicitud;FechaUltimaDescarga;UsuarioDeDescarga;NombreFichero;MensajeXML;Incidencias"
                LineaCSV = "idSolicitud;CodigoDeSolicitud;FechaSolicitud;Codigo;CodSituacion;Situacion;FechaDeUpload;UsuarioDeUpload;Estado"

                LineaCSVStepModif = "idSolicitudStep;idSolicitud;FechaUploadSolicitudStep;CodigoREEEmpresaEmisora;CodigoREEEmpresaDestino;CodigoDelProceso;CodigoDePaso;SecuencialDeSolicitud;FechaUltimaDescarga;UsuarioDeDescarga;NombreFichero;MensajeXML;Incidencias"
                LineaCSVModif = "idSolicitud;CodigoDeSolicitud;FechaSolicitud;Codigo;CodSituacion;Situacion;FechaDeUpload;UsuarioDeUpload;Estado"

                oSWCSVStep.WriteLine(LineaCSVStep)
                oSWCSVStepModif.WriteLine(LineaCSVStepModif)
                oSWCSV.WriteLine(LineaCSV)
                oSWCSVModif.WriteLine(LineaCSVModif)

            End If

            Cursor = Cursors.WaitCursor
            ' The period checks run only when the period is not being kept and the state is "01"
            ' or "03".
            If chkMantenerPer.Checked = False Then
                If estado = "01" Or estado = "03" Then
                    'Buscar si existe algún periodo de lectura incompleto y en caso afirmativo informar
                    Dim tCups As String = ""
                    ' A comma list of contract numbers is built and its trailing comma removed.
                    ' For example, contracts 101 and 102 give "101,102,", which becomes "101,102"
                    ' and is used in the IN clauses below.
                    For Each crow In dt.Rows
                        tCups = tCups & crow("Contrato") & ","
                    Next
                    tCups = tCups.Substring(0, tCups.Length - 1)
                    sSql = "select Codabonado, CUPS, AñoLectura, BimLectura, AM from recibografico  " +
                     "WHERE Empresa = @Empresa and AM = 'A' " &
                     "AND CodAbonado IN (" & tCups & ")"

                    Dim cmd = New SqlCommand(sSql, db)
                    cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                    cmd.CommandTimeout = 0
                    Dim da = New SqlDataAdapter(cmd)
                    ' dtPeriodosCUPS and dtLecturas are form-level tables filled here for the
                    ' selected contracts only. They are later used to slice each contract's
                    ' readings before CambiarPerAMensual is called.
                    dtPeriodosCUPS = New DataTable
                    da.Fill(dtPeriodosCUPS)
                    sSql = "select * from lecturas WHERE Empresa = @Empresa and CodAbonado IN (" & tCups & ")"

                    cmd = New SqlCommand(sSql, db)
                    cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                    cmd.CommandTimeout = 0
                    daLecturas = New SqlDataAdapter(cmd)
                    dtLecturas = New DataTable
                    cbLecturas.DataAdapter = daLecturas
                    daLecturas.Fill(dtLecturas)
                    ' Both flags are reset before the check loop so that a value left over from an
                    ' earlier run cannot end this one.
                    sobreescribirLecturaExiste = False
                    falloLecturaExiste = False

                    For Each drow In dt.Rows
                        ' The failure flag is tested before each row and again after the loop.
                        ' Once it is set, the run ends with nothing generated and no state
                        ' changed.
                        If falloLecturaExiste Then
                            pnlProceso.Visible = False
                            Cursor = Cursors.Default
                            pnlXML.Visible = False
                            Return
                        End If
                        ' ComprobarFacturacionCUPS is consulted for each row unless ChkOmitir is
                        ' checked. A single False stops the whole operation and names the
                        ' contract, client and CUPS in the message.
                        If ChkOmitir.Checked = False Then
                            If Not ComprobarFacturacionCUPS(drow) Then
                                MessageBox.Show("Al menos uno de los CUPS seleccionados para el cambio de período de facturación no tiene el período cerrado. No se puede realizar la operación" & vbCrLf & "Registro localizado: " & vbCrLf & "Contrato: " & drow("Contrato") & vbCrLf & "Cliente: " & drow("Descripcion") & vbCrLf & "CUPS: " & drow("CUPS"))
                                pnlProceso.Visible = False
                                Cursor = Cursors.Default
                                Exit Sub
                            End If
                        End If
                    Next
                    If falloLecturaExiste Then
                        pnlProceso.Visible = False
                        Cursor = Cursors.Default
                        pnlXML.Visible = False
                        Return
                    End If
                End If
            End If
            ' The loop runs backwards so that RemoveAt(i) does not shift the indexes of rows still
            ' to be visited.
            For i = dt.Rows.Count - 1 To 0 Step -1
                Dim encontrado01 As Boolean = False
                Dim encontradoMayor01 As Boolean = False
                Dim dtfilas As New DataTable
                ' The states already recorded for the row's CUPS are compared with the requested
                ' one. encontrado01 means the same state already exists, and encontradoMayor01
                ' means a state that ranks higher exists.
                If dtEstadoTelegestion.Select("CUPS='" & dt(i)("CUPS") & "'").Length > 0 Then
                    dtfilas = dtEstadoTelegestion.Select("CUPS='" & dt(i)("CUPS") & "'").CopyToDataTable
                    ' The branches give the order 00, 02, 03, 01. Requesting "00" is blocked by
                    ' any of 01, 02 or 03; "02" is blocked by 03 or 01; "03" is blocked by 01; and
                    ' "01" is never blocked.
                    Select Case estado
                        Case "00"
                            For Each row As DataRow In dtfilas.Rows
                                If row("Estado") = "00" Then
                                    encontrado01 = True
                                End If
                                If row("Estado") = "02" OrElse row("Estado") = "03" OrElse row("Estado") = "01" Then
                                    encontradoMayor01 = True
                                End If
                            Next
                        Case "01"
                            For Each row As DataRow In dtfilas.Rows
                                If row("Estado") = "01" Then
                                    encontrado01 = True
                                End If
                            Next
                        Case "02"
                            For Each row As DataRow In dtfilas.Rows
                                If row("Estado") = "02" Then
                                    encontrado01 = True
                                End If
                                If row("Estado") = "03" OrElse row("Estado") = "01" Then
                                    encontradoMayor01 = True
                                End If
                            Next
                        Case "03"
                            For Each row As DataRow In dtfilas.Rows
                                If row("Estado") = "03" Then
                                    encontrado01 = True
                                End If
                                If row("Estado") = "01" Then
                                    encontradoMayor01 = True
                                End If
                            Next
                    End Select
                End If

                ' A row in a higher state is always dropped. A row already in the requested state
                ' is dropped only if chkSobreescribir is unchecked and the user answers No.
                If encontradoMayor01 Then
                    MessageBox.Show("El CUPS " & dt(i)("CUPS") & " ya se encuentra en un estado superior, no se puede generar este estado.", "Welnerio")
                    dt.Rows.RemoveAt(i)
                    Continue For
                ElseIf encontrado01 Then
                    If chkSobreescribir.Checked = False Then
                        If MessageBox.Show("El CUPS " & dt(i)("CUPS") & " ya se encuentra en el estado seleccionado, desea volver a generar el fichero?", "Welnerio", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                            dt.Rows.RemoveAt(i)
                        End If
                    End If
                End If

            Next
            For Each row In dt.Rows
                ' Unless the counter state is being kept, SITUACIONTG is set to the combo's
                ' SelectedValue for the main meter (type 1, class 1). When ComerPropia is "S" and
                ' a dbComer connection exists, the same update runs there too.
                If chkMantenerEstadoContador.Checked = False Then
                    'Actualizamos el estado de Telegestion
                    Dim sSqlContador As String = "UPDATE CONTADORES SET SITUACIONTG=@SITUACIONTG WHERE EMPRESA=@EMPRESA AND ABONADO=@ABONADO AND TIPOAPARATO=1 AND CLASEAPARATO=1"
                    Dim cmdContador As New SqlCommand(sSqlContador, db)
                    cmdContador.Parameters.Add("@SITUACIONTG", SqlDbType.Int).Value = CInt(cbEstado.SelectedValue)
                    cmdContador.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                    cmdContador.Parameters.Add("@ABONADO", SqlDbType.Int).Value = row("Contrato")
                    If db.State = ConnectionState.Open = False Then db.Open()
                    cmdContador.ExecuteNonQuery()
                    If row("ComerPropia").ToString.ToUpper = "S" AndAlso dbComer IsNot Nothing Then
                        cmdContador.Connection = dbComer
                        If dbComer.State = ConnectionState.Open = False Then dbComer.Open()
                        cmdContador.ExecuteNonQuery()
                    End If
                End If

                Dim CodDistribuidora = ""
                Dim CodComerc = ""
                ' CodDistribuidora is the company's NumEmpUniversal padded to four digits, so 21
                ' becomes "0021". It is the sender code in the XML header.
                sSql = "select NumEmpUniversal from Empresa where CodigoEmpresa = @Empresa "
                Dim cmd As New SqlCommand(sSql, db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                Dim CodC As Integer = cmd.ExecuteScalar
                CodDistribuidora = CodC.ToString.PadLeft(4, "0")
                sSql = "select emppeaje from abonados where Empresa = @Empresa and CodAbonado=@CodAbonado"
                cmd = New SqlCommand(sSql, db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@CodAbonado", SqlDbType.NVarChar).Value = row("Contrato")
                ' emppeaje supplies the receiving company's code. A NULL value skips the rest of
                ' this row, but the counter update above has already been applied.
                If cmd.ExecuteScalar IsNot DBNull.Value Then
                    CodC = cmd.ExecuteScalar
                Else
                    MessageBox.Show("El cliente " & row("Descripcion") & " No tiene un codigo de Red Eléctrica registrado. No se le pueden generar D1 si no se resuelve esta situación.")
                    Continue For
                End If
                ' CodC now holds emppeaje. The padded form names the output subfolder, and the raw
                ' value is later used to look up the marketer in comercializadoras.
                CodComerc = CodC.ToString.PadLeft(4, "0")

                Dim codigoSolicitud As String = ""
                ' The request code is 12 characters whenever the contract fits its zero format. A
                ' 7- or 8-digit contract gets MMdd plus 8 digits, a 5- or 6-digit one gets yyMMdd
                ' plus 6 digits, and a shorter one gets yyyyMMdd plus 4 digits, so contract 123
                ' gives yyyyMMdd followed by "0123".
                If row("Contrato").ToString.Length > 8 Then
                    codigoSolicitud = Format(Integer.Parse(row("Contrato").ToString), "000000000000")
                ElseIf row("Contrato").ToString.Length > 6 Then
                    codigoSolicitud = Date.Now.ToString("MMdd") & Format(Integer.Parse(row("Contrato").ToString), "00000000")
                ElseIf row("Contrato").ToString.Length >= 5 Then
                    codigoSolicitud = Date.Now.ToString("yyMMdd") & Format(Integer.Parse(row("Contrato").ToString), "000000")
                Else
                    codigoSolicitud = Date.Now.ToString("yyyyMMdd") & Format(Integer.Parse(row("Contrato").ToString), "0000")
                End If

                Dim fechaGen As String = DateTime.Parse(dtpFechaGen.Value).ToString("yyyy-MM-ddTHH:mm:ss")

                ' The billing period is 2 only for state "02" and 1 for every other state. It is
                ' written as a two-digit "02" or "01".
                Dim iPeriodFact As Integer
                If estado = "02" Then
                    iPeriodFact = 2
                Else
                    iPeriodFact = 1
                End If
                If chkGenerarXML_D1.Checked Then
                    ' State "00" produces no XML, but it still reaches the state recording below.
                    If estado <> "00" Then
                        Dim xmlWrite As XmlTextWriter = Nothing
                        Dim cabecera As String
                        Dim result = New StringWriter()
                        Dim Pxml As New XmlTextWriter(result)
                        'Generamos nuestro fichero XML
                        Dim carpetaExp As String = AppPath(False) & "\FicherosXML\D1"
                        If Not Directory.Exists(carpetaExp) Then MkDir(carpetaExp)
                        Dim carpetaMes As String = Date.Today.ToString("yyyy_MM")
                        carpetaExp = carpetaExp & "\" & carpetaMes
                        If Not Directory.Exists(carpetaExp) Then MkDir(carpetaExp)
                        Dim carpetaFecha As String = DateTime.Parse(dtpFechaGen.Value).ToString("dd_MM_yyyy_HH.mm")
                        carpetaExp = carpetaExp & "\" & carpetaFecha
                        If Not Directory.Exists(carpetaExp) Then MkDir(carpetaExp)
                        carpetaExp = carpetaExp & "\" & CodComerc
                        If Not Directory.Exists(carpetaExp) Then MkDir(carpetaExp)
                        Dim nombreArchivo As String = "D1" & estado & row("CUPS") & ".xml"
                        ' The writer uses ISO-8859-1 encoding. The Finally below closes it even if
                        ' writing an element throws.
                        xmlWrite = New XmlTextWriter(carpetaExp & "\" & nombreArchivo,
                                                         System.Text.Encoding.GetEncoding("ISO-8859-1"))
                        Try
                        ' Inicio las propiedades
                        xmlWrite.Formatting = Formatting.Indented
                        xmlWrite.Indentation = 4

                        xmlWrite.WriteStartDocument()
                        ' NuevosFormatosXML() selects the layout. With 0, the root is
                        ' MensajeMotivo with an AgenteSolicitante attribute, and the header ends
                        ' with Codigo and Version "02". With any other value, the root is
                        ' MensajeNotificacionCambiosATRDesdeDistribuidor and the header ends with
                        ' a CUPS element.
                        If NuevosFormatosXML() = 0 Then
                            xmlWrite.WriteStartElement("MensajeMotivo")
                        Else
                            xmlWrite.WriteStartElement("MensajeNotificacionCambiosATRDesdeDistribuidor")
                        End If
                        xmlWrite.WriteAttributeString("xmlns", "http://localhost/elegibilidad")
                        If NuevosFormatosXML() = 0 Then
                            xmlWrite.WriteAttributeString("AgenteSolicitante", CodDistribuidora)
                            'Escribimos la cabecera
                            xmlWrite.WriteStartElement("Cabecera")
                            xmlWrite.WriteStartElement("CodigoREEEmpresaEmisora")
                            xmlWrite.WriteString(CodDistribuidora)
                            xmlWrite.WriteEndElement()
                            xmlWrite.WriteStartElement("CodigoREEEmpresaDestino")
                            xmlWrite.WriteString(CodComerc)
                            xmlWrite.WriteEndElement()
                            xmlWrite.WriteStartElement("CodigoDelProceso")
                            xmlWrite.WriteString("D1")
                            xmlWrite.WriteEndElement()
                            xmlWrite.WriteStartElement("CodigoDePaso")
                            xmlWrite.WriteString("01")
                            xmlWrite.WriteEndElement()
                            xmlWrite.WriteStartElement("CodigoDeSolicitud")
                            xmlWrite.WriteString(codigoSolicitud)
                            xmlWrite.WriteEndElement()
                            xmlWrite.WriteStartElement("SecuencialDeSolicitud")
                            xmlWrite.WriteString("01")
                            xmlWrite.WriteEndElement()
                            xmlWrite.WriteStartElement("Codigo")
                            xmlWrite.WriteString(row("CUPS"))
                            xmlWrite.WriteEndElement()
                            xmlWrite.WriteStartElement("FechaSolicitud")
                            xmlWrite.WriteString(fechaGen)
                            xmlWrite.WriteEndElement()
                            xmlWrite.WriteStartElement("Version")
                            xmlWrite.WriteString("02")
                            xmlWrite.WriteEndElement()
                            xmlWrite.WriteEndElement()
                        Else  'Nuevos formatos 19/05/2018
                            'Escribimos la cabecera
                            xmlWrite.WriteStartElement("Cabecera")
                            xmlWrite.WriteStartElement("CodigoREEEmpresaEmisora")
                            xmlWrite.WriteString(CodDistribuidora)
                            xmlWrite.WriteEndElement()
                            xmlWrite.WriteStartElement("CodigoREEEmpresaDestino")
                            xmlWrite.WriteString(CodComerc)
                            xmlWrite.WriteEndElement()
                            xmlWrite.WriteStartElement("CodigoDelProceso")
                            xmlWrite.WriteString("D1")
                            xmlWrite.WriteEndElement()
                            xmlWrite.WriteStartElement("CodigoDePaso")
                            xmlWrite.WriteString("01")
                            xmlWrite.WriteEndElement()
                            xmlWrite.WriteStartElement("CodigoDeSolicitud")
                            xmlWrite.WriteString(codigoSolicitud)
                            xmlWrite.WriteEndElement()
                            xmlWrite.WriteStartElement("SecuencialDeSolicitud")
                            xmlWrite.WriteString("01")
                            xmlWrite.WriteEndElement()
                            xmlWrite.WriteStartElement("FechaSolicitud")
                            xmlWrite.WriteString(fechaGen)
                            xmlWrite.WriteEndElement()
                            xmlWrite.WriteStartElement("CUPS")
                            xmlWrite.WriteString(row("CUPS"))
                            xmlWrite.WriteEndElement()
                            xmlWrite.WriteEndElement()
                        End If

                        ' With the value 1, the notification block also carries the planned change
                        ' date and, for states 01 to 03, the billing period inside it. In every
                        ' other case, the billing period is written as a sibling element after the
                        ' notification block.
                        If NuevosFormatosXML() = 1 Then
                            xmlWrite.WriteStartElement("NotificacionCambiosATRDesdeDistribuidor")
                            xmlWrite.WriteStartElement("MotivoCambioATRDesdeDistribuidora")
                            xmlWrite.WriteString(estado)
                            xmlWrite.WriteEndElement()
                            xmlWrite.WriteStartElement("FechaPrevistaAplicacionCambioATR")
                            xmlWrite.WriteString(DateTime.Parse(dtPFechaCambio.Value).ToString("yyyy-MM-dd"))
                            xmlWrite.WriteEndElement()

                            If estado = "01" Or estado = "02" Or estado = "03" Then
                                xmlWrite.WriteStartElement("PeriodicidadFacturacion")
                                xmlWrite.WriteString(iPeriodFact.ToString.PadLeft(2, "0"))
                                xmlWrite.WriteEndElement()
                            End If
                            xmlWrite.WriteEndElement()
                        Else
                            xmlWrite.WriteStartElement("NotificacionCambiosATRDesdeDistribuidor")
                            xmlWrite.WriteStartElement("MotivoCambioATRDesdeDistribuidora")
                            xmlWrite.WriteString(estado)
                            xmlWrite.WriteEndElement()
                            xmlWrite.WriteEndElement()
                            xmlWrite.WriteStartElement("PeriodicidadFacturacion")
                            xmlWrite.WriteString(iPeriodFact.ToString.PadLeft(2, "0"))
                            xmlWrite.WriteEndElement()
                        End If

                        ' This closes the root element opened after WriteStartDocument.
                        xmlWrite.WriteEndElement()
                        cabecera = result.ToString()
                        result.Close()
                        Finally
                        xmlWrite.Close()
                        End Try

                        ' The file path is passed along with the request code, the sender and
                        ' receiver codes, the CUPS and the fixed process D1, step 01 and sequence
                        ' 01. GuardarArchivoCV also receives dtSubirFtp and the source row.
                        GuardarArchivoCV(dtSubirFtp, carpetaExp & "\" & nombreArchivo, 1, row, CodComerc, codigoSolicitud, CodDistribuidora, CodComerc, row("CUPS"), "D1", "01", "01", 0, 0, 0)


                    End If
                End If
                'Guardamos en la tabla EstadoTelegestionCUPS
                Dim fila() = dtEstadoTelegestion.Select("CUPS = '" & row("CUPS") & "' AND Estado = '" & estado & "'")
                ' The decision to insert or update uses the snapshot loaded before the loop, to which
                ' each inserted record is added. A record for this CUPS and state only has its
                ' FechaCreacion refreshed.
                If fila.Length = 0 Then
                    sSql = "INSERT INTO EstadoTelegestionCUPS(Empresa, CUPS, Estado, FechaCreacion) " &
                            "VALUES (@Empresa,@CUPS,@Estado,@FechaCreacion)"
                Else
                    sSql = "UPDATE EstadoTelegestionCUPS SET FechaCreacion=@FechaCreacion WHERE Empresa=@Empresa AND CUPS=@CUPS AND Estado=@Estado"
                End If
                ' FechaCreacion is taken from the generation picker rather than the current clock,
                ' for inserts and updates alike.
                cmd = New SqlCommand(sSql, db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@CUPS", SqlDbType.NVarChar).Value = row("CUPS")
                cmd.Parameters.Add("@Estado", SqlDbType.NVarChar).Value = estado
                cmd.Parameters.Add("@FechaCreacion", SqlDbType.DateTime).Value = DateTime.Parse(dtpFechaGen.Value)
                ' A failed statement is reported and the loop moves on to the next row. The
                ' snapshot row is added only after the statement succeeds.
                Try
                    cmd.ExecuteNonQuery()
                    If fila.Length = 0 Then
                        Dim drNuevo As DataRow = dtEstadoTelegestion.NewRow
                        drNuevo("CUPS") = row("CUPS")
                        drNuevo("Estado") = estado
                        dtEstadoTelegestion.Rows.Add(drNuevo)
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Welnerio")
                End Try

                ' Period handling runs again for each row, using the same setting and states as
                ' the checks above.
                If chkMantenerPer.Checked = False Then
                    If estado = "01" Or estado = "03" Then
                        'pasar tarifas a mensuales, en caso de ser necesario
                        dtFilasLecturas = Nothing
                        ' dtFilasLecturas is set to this contract's readings, or an empty table
                        ' with the same columns, before CambiarPerAMensual is called. It relies on
                        ' the dtLecturas filled in the check phase.
                        If dtLecturas.Select("CodAbonado='" & row("Contrato") & "'").Length > 0 Then
                            dtFilasLecturas = dtLecturas.Select("CodAbonado='" & row("Contrato") & "'").CopyToDataTable
                        Else
                            dtFilasLecturas = dtLecturas.Clone
                        End If

                        CambiarPerAMensual(row, db, CodigoEmpresa, True)
                    End If

                    'si esta facturando una comercializadora propia, intentar pasar a mensual la tarifa
                    sSql = "select * from comercializadoras where empresa=@Empresa and codigo=@Codigo and Propia='S'"
                    cmd = New SqlCommand(sSql, db)
                    cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                    cmd.Parameters.Add("@Codigo", SqlDbType.Int).Value = CodC
                    Dim dtCom As New DataTable
                    Dim daCom As New SqlDataAdapter(cmd)
                    daCom.Fill(dtCom)
                    Dim codigoEmp As Integer = 0
                    If dtCom.Rows.Count <> 0 Then
                        If dtCom(0)("CodigoInterno") IsNot DBNull.Value Then
                            codigoEmp = dtCom(0)("CodigoInterno")
                        End If
                    End If
                    If codigoEmp <> 0 Then
                        If estado = "01" Or estado = "03" Then
                            CambiarPerAMensual(row, dbComer, codigoEmp, False)
                        End If
                    End If
                End If
            Next
            ' The writers are closed before SubirCSV so that the files are complete. TablaXML and
            ' TipoOperacion must be set before the FTP form is shown, because frmFTPBloque works
            ' from them.
            If RutaFtp <> "" Then
                oSWCSVStep.Close()
                oSWCSVStepModif.Close()
                oSWCSV.Close()
                oSWCSVModif.Close()
                SubirCSV()

                TablaXML = TmptablaFTP
                TipoOperacion = 0

                frmFTPBloque.ShowDialog()
            End If
            pnlXML.Visible = False

            pnlProceso.Visible = False
            Cursor = Cursors.Default
            MessageBox.Show("Proceso Finalizado", "Welnerio",
                            MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            ' The state selection is cleared and Visualizar is triggered, so the grid is rebuilt
            ' with the new states.
            cbEstado.SelectedIndex = -1
            Visualizar.PerformClick()
        Catch ex As Exception
            ' Any exception ends the run with its message and hides the progress panel. pnlXML and
            ' the cursor are left as they were.
            MessageBox.Show(ex.Message, "Welnerio")
            pnlProceso.Visible = False
        Finally
            If oSWCSVStep IsNot Nothing Then oSWCSVStep.Close()
            If oSWCSVStepModif IsNot Nothing Then oSWCSVStepModif.Close()
            If oSWCSV IsNot Nothing Then oSWCSV.Close()
            If oSWCSVModif IsNot Nothing Then oSWCSVModif.Close()
        End Try
    End Sub



End Class
