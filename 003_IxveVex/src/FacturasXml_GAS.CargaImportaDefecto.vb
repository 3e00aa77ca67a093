' Loads supplier invoice XML files into the FacturasXML table and files a copy of each processed
' file into dated folders. The form's Load handler creates the working folders, sets carpetaXML
' and carpetaTemporal, and starts the grid-loading worker. The two import buttons capture the
' invoice-type combo text, reset numImportados, lock the buttons and start a worker.
' ImportaDefecto reads every .xml file in carpetaXML, skips duplicates and unsupported types, and
' inserts one row per invoice with the first incidence code and the collected incidence texts. At
' the end it reloads the grid through CargaGrid.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.IO
Imports System.Data
Imports System.Xml.Serialization
Imports System.Security.Cryptography
Imports System.Xml
Imports ClosedXML.Excel

Partial Public Class FacturasXml_GAS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once when the form opens, and must run before any import, because ImportaDefecto and
    ''' borrarFicheros read carpetaXML and the button handlers use the workers created here.
    ''' </summary>
    Private Sub Facturas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' FacturasXML is the inbox scanned by ImportaDefecto, and its dated subfolders hold the
        ' archived copies, so it must exist before any scan.
        If Not IO.Directory.Exists(AppPath(True) + "FacturasXML") Then
            IO.Directory.CreateDirectory(AppPath(True) + "FacturasXML")
        End If

        If Not IO.Directory.Exists(AppPath(True) + "FacturasVariosXML") Then
            IO.Directory.CreateDirectory(AppPath(True) + "FacturasVariosXML")
        End If

        carpetaXML = AppPath(True) + "FacturasXML"
        If Not IO.Directory.Exists(AppPath(True) + "Temporal") Then
            IO.Directory.CreateDirectory(AppPath(True) + "Temporal")
        End If

        ' The Date values are turned into text with the current culture's date format.
        tbDesde.Text = tpDesde.Value.Date
        tbHasta.Text = tpHasta.Value.Date
        carpetaTemporal = AppPath(True) + "Temporal"

        ' Each operation gets its own BackgroundWorker, so a worker that is still busy is not
        ' reused by a different action.
        CargarGridbg = New BackgroundWorker
        ImportaDefectobg = New BackgroundWorker
        ImportaSeleccionbg = New BackgroundWorker
        ProcesaFicherobg = New BackgroundWorker

        ' Panel10 acts as the busy indicator while CargarGridbg loads the grid; the buttons stay
        ' locked until activaBotones is called.
        Panel10.Visible = True
        cbTipoFacturaText = cbTipoFactura.Text
        setCodIncidencia()
        bloqueaBotones()
        CargarGridbg.RunWorkerAsync()

        ToolTip1.SetToolTip(btnFiltrar, "Filtrar")

    End Sub

    ''' <summary>
    ''' Sets up the shared state read during the import (accion, cbTipoFacturaText, numImportados
    ''' reset to zero), locks the buttons and starts ImportaDefectobg.
    ''' </summary>
    Private Sub btnImportaDefecto_Click(sender As Object, e As EventArgs) Handles btnImportaDefecto.Click
        accion = "Importando..."
        lbCargando.Text = accion
        Panel10.Visible = True

        cbTipoFacturaText = cbTipoFactura.Text
        numImportados = 0

        setCodIncidencia()
        bloqueaBotones()
        ImportaDefectobg.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Permanently deletes every top-level .xml file in carpetaXML, bypassing the recycle bin;
    ''' subfolders such as the dated archive folders are not touched.
    ''' </summary>
    Sub borrarFicheros()
        For Each foundFile As String In My.Computer.FileSystem.GetFiles(carpetaXML, FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
            My.Computer.FileSystem.DeleteFile(foundFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Next
    End Sub

    ''' <summary>
    ''' Locks the buttons before the file dialog opens, so every path that does not start
    ''' ImportaSeleccionbg must hide Panel10 and call activaBotones itself.
    ''' </summary>
    Private Sub btnImportaSeleccion_Click(sender As Object, e As EventArgs) Handles btnImportaSeleccion.Click
        accion = "Importando..."
        lbCargando.Text = accion
        Panel10.Visible = True
        cbTipoFacturaText = cbTipoFactura.Text
        numImportados = 0

        setCodIncidencia()
        bloqueaBotones()

        ' lbFicheros is replaced with a new list on each click, so files chosen in an earlier
        ' selection are never imported again.
        lbFicheros = New List(Of String)
        OpenFileDialog1.FileName = ""
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Handles an OK result that comes back with no file names; like a cancel, it undoes
            ' the busy state and returns.
            If OpenFileDialog1.FileNames.Length = 0 Then
                Panel10.Visible = False
                activaBotones()
                Exit Sub
            End If
            For Each foundFile As String In OpenFileDialog1.FileNames
                lbFicheros.Add(foundFile)

            Next
            ' The worker is started only after lbFicheros is fully filled, so the import sees the
            ' complete selection.
            ImportaSeleccionbg.RunWorkerAsync()
        Else
            Panel10.Visible = False
            activaBotones()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' For each file the order is: check the XML is well formed, load it as a DataSet, check the
    ''' required tables, then handle each factura row (duplicate check, type filter, client lookup,
    ''' incidence checks, insert, archive copy). Any exception not caught inside the loop jumps to
    ''' the outer Catch, which stops the remaining files and skips the CargaGrid refresh.
    ''' </summary>
    Private Sub ImportaDefecto()
        Try
            conectar()

            ' The ListBox is used only as a list of paths and is never shown.
            Dim ficheros As New ListBox

            ficheros.Items.Clear()
            For Each foundFile As String In My.Computer.FileSystem.GetFiles(carpetaXML, FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                ficheros.Items.Add(foundFile)
            Next

            Dim numImportar = ficheros.Items.Count

            ' With no files, Exit Sub leaves before CargaGrid, so the grid is not refreshed in
            ' that case.
            If ficheros.Items.Count = 0 Then
                MessageBox.Show("No hay ficheros en esta ruta", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            Else

                If MessageBox.Show("¿Desea importar " & CInt(ficheros.Items.Count) & " ficheros?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    ' Loads the whole incidence catalogue once for the run; dv1 is later filtered
                    ' by Codigo to read the text of each incidence.
                    Dim sqlComm1 As New SqlCommand("SELECT * FROM IncidenciasXMLFacturas", db)
                    Dim da1 As New SqlDataAdapter(sqlComm1)
                    Dim builder1 As SqlCommandBuilder = New SqlCommandBuilder(da1)
                    Dim DT1 As New DataTable
                    da1.Fill(DT1)
                    Dim dv1 As New DataView(DT1)

                    For i = 0 To ficheros.Items.Count - 1
                        Dim fInfo = New FileInfo(ficheros.Items(i).ToString)

                        Dim nombreFichero As String
                        Dim fecha As Date
                        Dim fechaFactura As Date
                        Dim estado As String

                        Dim importar As Boolean = True
                        Dim tipofact As String
                        Dim cups As String
                        Dim codCliente As Integer

                        ' textoIncidencias is a shared field; it is cleared per file here and
                        ' again per invoice row, so each inserted row carries only its own
                        ' incidence texts.
                        textoIncidencias = ""

                        ' The external resolver is disabled so reading the file does not fetch
                        ' external resources named in the XML.
                        Dim lectorXml As New XmlTextReader(fInfo.FullName)
                        lectorXml.XmlResolver = Nothing
                        Dim Xml As SqlXml
                        Dim ficheroSerializado As String
                        Try
                            ' Creating SqlXml parses the file as XML; a file that is not well
                            ' formed throws XmlException and is skipped before anything is
                            ' written, while Finally still closes the reader.
                            Xml = New SqlXml(lectorXml)
                            ficheroSerializado = Xml.Value
                        Catch ex As XmlException
                            MessageBox.Show("El fichero " & fInfo.Name & " no es el tipo de fichero esperado.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                            Continue For
                        Finally
                            lectorXml.Close()
                        End Try
                        Xml = Nothing


                        ' ReadXml maps the XML elements to DataTables named after them (cabecera,
                        ' datosempresaemisora, factura), which the later lookups read by name.
                        Dim file = New DataSet
                        Try
                            file.ReadXml(fInfo.FullName)
                        Catch ex As Exception
                            MessageBox.Show("El fichero " & fInfo.Name & " no es el tipo de fichero esperado.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                            ' Unlike the XmlException case, a ReadXml failure does not leave the
                            ' loop; importar = False only bypasses the per-invoice work, and the
                            ' clean-up after it still runs.
                            importar = False
                        End Try

                        If importar Then

                            Dim tipoFactura As String = ""
                            nombreFichero = fInfo.Name

                            'No comprobamos que todos los campos estén rellenos para poder importar ficheros con información incompleta
                            If Not file.Tables.Contains("datosempresaemisora") Then
                                MessageBox.Show("El fichero no contiene información acerca de la empresa emisora.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                                Continue For
                            End If
                            If Not file.Tables.Contains("factura") Then
                                MessageBox.Show("El fichero no contiene facturas.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                                Continue For
                            End If

                            ' Here and at the two checks above only this file is skipped.
                            If file.Tables("cabecera")(0)("CodProceso") = "33" Then
                                MessageBox.Show("Opción no permitida para Facturas Tipo 33.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                                Continue For
                            End If

                            Dim codEmisora As Integer
                            ' The emitting company code comes from the first cabecera row and is
                            ' used for every invoice in the file.
                            codEmisora = file.Tables("cabecera")(0)("empresaemisora")


                            ' Each factura row is handled on its own: one file can lead to several
                            ' inserts, duplicates or skips, and the same file may be copied into
                            ' more than one archive folder.
                            For Each row As DataRow In file.Tables("factura").Rows

                                textoIncidencias = ""
                                Dim numFac As String
                                Dim numPseudofac As String

                                numFac = row("numfactura").ToString
                                ' Reading a column that is not in the table throws, so files
                                ' without NumPseudoFactura get an empty string and are compared as
                                ' an empty pseudo-invoice number.
                                Try
                                    numPseudofac = row("NumPseudoFactura").ToString
                                Catch
                                    numPseudofac = ""
                                End Try

                                ' An invoice counts as already imported only when company, invoice
                                ' number, emitter and pseudo-invoice number all match;
                                ' ExecuteScalar returns Nothing when there is no such row.
                                Dim consulta As New SqlCommand("Select * from FacturasXML where Empresa=@empresa and NumFactura = @numFac and codEmisora=@codEmisora and PseudoFactura=@PseudoFactura", db)
                                consulta.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = numFac
                                consulta.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = codEmisora
                                consulta.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                consulta.Parameters.Add("@PseudoFactura", SqlDbType.NVarChar).Value = numPseudofac

                                Dim resultado As String = consulta.ExecuteScalar()

                                If resultado Is Nothing Then
                                    Dim estaba As Boolean = True

                                    tipoFactura = row("tipofactura").ToString
                                    cups = row("cups").ToString
                                    ' CDate parses the text with the current culture; a date it
                                    ' cannot read throws and goes to the outer Catch.
                                    fechaFactura = CDate(row("fecfactura").ToString)

                                    Dim strTipoFac As String
                                    Dim strTipoFacHidden As String

                                    ' Codes 01, 11 and 99 become Normal, Pseudofactura and
                                    ' Agregada, all with the type Peaje; any other code is stored
                                    ' as type "Sin tipo" with code "00".
                                    Select Case tipoFactura.ToString
                                        Case "01"
                                            tipofact = "Peaje"
                                            strTipoFac = "Normal"
                                        Case "11"
                                            tipofact = "Peaje"
                                            strTipoFac = "Pseudofactura"
                                        Case "99"
                                            tipofact = "Peaje"
                                            strTipoFac = "Agregada"
                                        Case Else
                                            tipofact = "Sin tipo"
                                            strTipoFac = "00"
                                    End Select


                                    ' Pseudo-invoices (code 11) are handled only when B703211()
                                    ' returns 1; otherwise the Q1 message is shown and the row is
                                    ' skipped. All other types always pass this check.
                                    If strTipoFac <> "Pseudofactura" Or B703211() = 1 Then
                                        ' For an aggregated invoice, a row already stored for the
                                        ' company with the same PseudoFactura sets estaba to
                                        ' False, so the aggregate is skipped with the message in
                                        ' the Else branch.
                                        If strTipoFac = "Agregada" And B703211() = 1 Then
                                            'Si se está importando una agregada se comprueba que no esté ya la pseudofactura
                                            Dim consulta2 As New SqlCommand("Select * from FacturasXML where Empresa=@empresa and PseudoFactura=@PseudoFactura", db)
                                            consulta2.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = numFac
                                            consulta2.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = codEmisora
                                            consulta2.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                            consulta2.Parameters.Add("@PseudoFactura", SqlDbType.NVarChar).Value = numPseudofac

                                            Dim resultado2 As String = consulta2.ExecuteScalar()

                                            If resultado2 IsNot Nothing Then
                                                estaba = False
                                            End If
                                        End If
                                        If estaba Then
                                            ' Every new row starts as Abierto with today's date;
                                            ' incidence codes 1, 2 and 3 below change the state to
                                            ' Rechazado.
                                            estado = "Abierto"
                                            fecha = Date.Now.Date

                                            Dim cupsi
                                            ' Only the first 20 characters of the CUPS are
                                            ' matched, as a LIKE prefix. For example, a
                                            ' 22-character CUPS matches any subscriber whose CUPS
                                            ' begins with those same 20 characters.
                                            If cups.Length > 20 Then
                                                cupsi = cups.Substring(0, 20)
                                            Else
                                                cupsi = cups
                                            End If

                                            Dim consultaCliente As New SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Alta'", db)
                                            consultaCliente.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cupsi + "%"
                                            consultaCliente.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                            ' A subscriber in Alta is looked up first. If that
                                            ' gives no row, the Integer is 0, which equals
                                            ' Nothing, so the lookup is repeated for subscribers
                                            ' in Baja; if both fail, codCliente stays 0.
                                            codCliente = consultaCliente.ExecuteScalar()
                                            If codCliente = Nothing Then
                                                consultaCliente = New SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Baja'", db)
                                                consultaCliente.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cupsi + "%"
                                                consultaCliente.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                                codCliente = consultaCliente.ExecuteScalar()
                                            End If


                                            ' Only the first incidence found sets the code
                                            ' (checked in the order 1, 2, 3, 10), but every
                                            ' incidence adds its text. For example, an unknown
                                            ' emitter plus an unknown client give code 1, state
                                            ' Rechazado and the texts for 1 and 3 joined by ". ".
                                            Dim codigoIncidencia As Integer = 0

                                            Dim empresaEM As String = ""
                                            empresaEM = codEmisora
                                            Dim ConsultaEmpresasDistrib As New SqlCommand("select empresa from EmpresasDistribuidoras where empresa=@empresa and codigo=@codigo", db)
                                            ConsultaEmpresasDistrib.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                            ConsultaEmpresasDistrib.Parameters.Add("@codigo", SqlDbType.NVarChar).Value = empresaEM
                                            Dim empresasDistribuidoras = ConsultaEmpresasDistrib.ExecuteScalar

                                            If empresasDistribuidoras Is Nothing Then
                                                ' dv1(0) reads the first catalogue row left by the
                                                ' filter; if the catalogue has no row for that code,
                                                ' the indexer throws and the outer Catch stops the
                                                ' import.
                                                dv1.RowFilter = "Codigo=1"
                                                If codigoIncidencia = 0 Then
                                                    codigoIncidencia = 1
                                                    estado = "Rechazado"
                                                End If

                                                textoIncidencias += dv1(0)("Texto") & ". "
                                            End If

                                            Dim empresaDestino As String = ""

                                            ' The destination company is read from the same first
                                            ' cabecera row and must appear in Comercializadoras
                                            ' for the current company.
                                            empresaDestino = file.Tables("cabecera")(0)("empresadestino").ToString
                                            Dim ConsultaEmpresasDestino As New SqlCommand("select empresa from Comercializadoras where empresa=@empresa and codigo=@codigo", db)
                                            ConsultaEmpresasDestino.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                            ConsultaEmpresasDestino.Parameters.Add("@codigo", SqlDbType.NVarChar).Value = empresaDestino
                                            Dim empresasDestino = ConsultaEmpresasDestino.ExecuteScalar

                                            If empresasDestino Is Nothing Then
                                                dv1.RowFilter = "Codigo=2"
                                                If codigoIncidencia = 0 Then
                                                    codigoIncidencia = 2
                                                    estado = "Rechazado"
                                                End If

                                                textoIncidencias += dv1(0)("Texto") & ". "
                                            End If

                                            ' This check matches the CUPS prefix against
                                            ' subscribers in any condition, while the codCliente
                                            ' lookup above checks only Alta and then Baja.
                                            Dim cliente As New SqlCommand("select cups from abonados where empresa=@empresa and cups like @cups", db)
                                            cliente.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                            cliente.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cupsi + "%"
                                            Dim existeCliente = cliente.ExecuteScalar

                                            If existeCliente Is Nothing Then
                                                dv1.RowFilter = "Codigo=3"
                                                If codigoIncidencia = 0 Then
                                                    codigoIncidencia = 3
                                                    estado = "Rechazado"
                                                End If

                                                textoIncidencias += dv1(0)("Texto") & ". "
                                            End If

                                            Dim tcf
                                            ' A file without the clasefact column is treated as
                                            ' "N", so it raises no incidence 10.
                                            Try
                                                tcf = row("clasefact").ToString
                                            Catch ex As Exception
                                                tcf = "N"
                                            End Try

                                            ' Incidence 10 is recorded but does not change the
                                            ' state, so such invoices stay Abierto and are filed
                                            ' as accepted.
                                            If tcf <> "N" Then
                                                dv1.RowFilter = "Codigo=10"
                                                If codigoIncidencia = 0 Then
                                                    codigoIncidencia = 10
                                                End If

                                                textoIncidencias += dv1(0)("Texto") & ". "

                                            End If

                                            ' The VALUES list has no column names, so the
                                            ' parameter order must match the column order of
                                            ' FacturasXML exactly.
                                            Dim InsertaXML As New SqlCommand("INSERT into FacturasXML VALUES (@empresa, @nombre, @fecha, @tipo, @codTipo, @estado, @cups, @codCliente, @codEmisora, @numFac, @feChaFactura, @fichero, @codigoIncidencia, @textoIncidencia,@PseudoFactura)", db)
                                            InsertaXML.Parameters.Add("@nombre", SqlDbType.NVarChar).Value = nombreFichero.ToString
                                            InsertaXML.Parameters.Add("@fecha", SqlDbType.DateTime).Value = fecha
                                            InsertaXML.Parameters.Add("@estado", SqlDbType.NVarChar).Value = estado
                                            InsertaXML.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = tipofact
                                            InsertaXML.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = strTipoFac
                                            InsertaXML.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups
                                            InsertaXML.Parameters.Add("@codCliente", SqlDbType.Int).Value = codCliente
                                            InsertaXML.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = codEmisora
                                            InsertaXML.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = numFac
                                            InsertaXML.Parameters.Add("@fechaFactura", SqlDbType.DateTime).Value = fechaFactura
                                            ' The whole file text captured by SqlXml above is
                                            ' stored with each invoice row, so a file with several
                                            ' invoices stores its full XML once per row.
                                            InsertaXML.Parameters.AddWithValue("@fichero", SqlDbType.Xml).Value = ficheroSerializado
                                            InsertaXML.Parameters.Add("@codigoIncidencia", SqlDbType.Int).Value = codigoIncidencia
                                            InsertaXML.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                            InsertaXML.Parameters.Add("@textoIncidencia", SqlDbType.NVarChar).Value = textoIncidencias
                                            InsertaXML.Parameters.Add("@PseudoFactura", SqlDbType.NVarChar).Value = numPseudofac
                                            InsertaXML.ExecuteNonQuery()

                                            ' Counts every inserted row, rejected ones included;
                                            ' duplicates and skipped rows are not counted.
                                            numImportados += 1

                                            ' Accepted files (code 0 or 10) are copied to
                                            ' FacturasXML\year-month\year-month-day\Aceptados.
                                            ' Single-digit months and days have no leading zero,
                                            ' and a file with the same name already in that folder
                                            ' is overwritten.
                                            If codigoIncidencia = 0 Or codigoIncidencia = 10 Then
                                                Dim fich As New XmlDocument
                                                fich.XmlResolver = Nothing
                                                fich.Load(fInfo.FullName)
                                                If Not IO.Directory.Exists(AppPath(True) + "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados") Then
                                                    IO.Directory.CreateDirectory(AppPath(True) + "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados")
                                                End If
                                                fich.Save(AppPath(True) + "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados\" & fInfo.Name)
                                                fich = Nothing

                                            Else
                                                ' Rows with code 1, 2 or 3 are copied to the
                                                ' matching Rechazados folder. The file in carpetaXML
                                                ' is left in place in every case.
                                                Dim fich As New XmlDocument
                                                fich.XmlResolver = Nothing
                                                fich.Load(fInfo.FullName)
                                                If Not IO.Directory.Exists(AppPath(True) + "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados") Then
                                                    IO.Directory.CreateDirectory(AppPath(True) + "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados")
                                                End If
                                                fich.Save(AppPath(True) + "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados\" & fInfo.Name)
                                                fich = Nothing
                                            End If
                                        Else
                                            MessageBox.Show("La pseudofactura " & numPseudofac.ToString & " Ya se ha importado en un B7032-11. No se procesará.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                        End If
                                    Else
                                        MessageBox.Show("El fichero " & nombreFichero.ToString & " tiene facturas Q1. No se procesarán.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                    End If
                                Else
                                    ' Duplicates get no new row; a copy of the file goes to the
                                    ' day's Repetidos folder, so the user can see which files were
                                    ' already imported.
                                    MessageBox.Show("El fichero " & nombreFichero.ToString & " ya está en la base de datos.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

                                    Dim fich As New XmlDocument
                                    fich.XmlResolver = Nothing
                                    fich.Load(fInfo.FullName)

                                    If Not IO.Directory.Exists(AppPath(True) + "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos") Then
                                        IO.Directory.CreateDirectory(AppPath(True) + "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos")
                                    End If
                                    fich.Save(AppPath(True) + "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos\" & fInfo.Name)

                                    fich = Nothing


                                End If
                            Next

                        End If
                        ' Clears the per-file references before the next iteration; rows already
                        ' inserted for this file stay in the database even if a later file fails.
                        fInfo = Nothing
                        Xml = Nothing
                        ficheroSerializado = Nothing
                    Next
                End If
            End If

            ficheros.Items.Clear()
            ficheros = Nothing
            ' Reloads the grid after a completed run; if the user answers No to the confirmation,
            ' this refresh also runs.
            CargaGrid()
        Catch ex As Exception
            ' Any unhandled error shows only its message and ends the whole run, leaving the files
            ' processed so far inserted and archived.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
End Class
