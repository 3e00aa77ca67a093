' Prepares working folders and background workers for importing invoice XML files, and runs the
' import that reads each file, validates it and stores one database row per invoice. On load the
' form creates the folders it needs, fills the date boxes, creates four BackgroundWorker
' instances, locks the buttons and starts the grid-loading worker. Both import buttons reset the
' shared fields accion, cbTipoFacturaText and numImportados and call setCodIncidencia before
' starting their worker; the selection button first gathers the chosen paths into lbFicheros.
' ImportaDefecto scans carpetaXML and checks each invoice for duplicates and related records in
' SQL Server. It inserts a FacturasXML row with an incidence code and text, then saves a copy into
' a dated Aceptados, Rechazados or Repetidos folder.
Imports System.Data.SqlTypes
Imports System.Xml
Imports System.Data.SqlClient
Imports System.IO

Partial Public Class FacturasXml_2017_GAS
    Inherits System.Windows.Forms.Form

    Private Sub Facturas_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Each folder is created only when it is missing. FacturasXML is the folder ImportaDefecto
        ' scans, and it is also the root under which the dated copies are saved.
        If Not System.IO.Directory.Exists(Datos.AppPath(True) & "FacturasXML") Then
            System.IO.Directory.CreateDirectory(Datos.AppPath(True) & "FacturasXML")
        End If
        If Not System.IO.Directory.Exists(Datos.AppPath(True) & "FacturasVariosXML") Then
            System.IO.Directory.CreateDirectory(Datos.AppPath(True) & "FacturasVariosXML")
        End If
        ' carpetaXML is the shared field read by both borrarFicheros and ImportaDefecto, so it
        ' must be set before any worker starts.
        carpetaXML = Datos.AppPath(True) & "FacturasXML"

        If Not System.IO.Directory.Exists(Datos.AppPath(True) & "Temporal") Then
            System.IO.Directory.CreateDirectory(Datos.AppPath(True) & "Temporal")
        End If

        ' The text boxes get the pickers' date part, converted to text, so both filters start
        ' equal to the pickers' dates with no time component.
        tbDesde.Text = tpDesde.Value.Date
        tbHasta.Text = tpHasta.Value.Date
        carpetaTemporal = Datos.AppPath(True) & "Temporal"

        ' The workers are created anew on each load. In this file bloqueaBotones is always called
        ' before RunWorkerAsync, and calling RunWorkerAsync on a worker that is still busy throws
        ' InvalidOperationException.
        CargarGridbg = New System.ComponentModel.BackgroundWorker
        ImportaDefectobg = New System.ComponentModel.BackgroundWorker
        ImportaSeleccionbg = New System.ComponentModel.BackgroundWorker
        ProcesaFicherobg = New System.ComponentModel.BackgroundWorker

        Panel10.Visible = True
        ' The combo text is copied here, on the UI thread, so later work can read a plain string
        ' field instead of the control.
        cbTipoFacturaText = cbTipoFactura.Text

        setCodIncidencia()

        bloqueaBotones()

        CargarGridbg.RunWorkerAsync()

        ToolTip1.SetToolTip(btnFiltrar, "Filtrar")
    End Sub

    Private Sub btnImportaDefecto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportaDefecto.Click

        accion = "Importando..."
        lbCargando.Text = accion
        Panel10.Visible = True
        cbTipoFacturaText = cbTipoFactura.Text
        ' numImportados goes back to zero so it counts only this run. ImportaDefecto adds one for
        ' each row it inserts.
        numImportados = 0
        setCodIncidencia()


        bloqueaBotones()
        ImportaDefectobg.RunWorkerAsync()

    End Sub
    ''' <summary>
    ''' Deletes every .xml directly inside carpetaXML, with no recycle bin, and shows a dialog only
    ''' on error. The dated Aceptados, Rechazados and Repetidos subfolders are left untouched
    ''' because the search is top-level only.
    ''' </summary>
    Public Sub borrarFicheros()
        For Each foundFile As String In My.Computer.FileSystem.GetFiles _
            (carpetaXML, FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
            My.Computer.FileSystem.DeleteFile(foundFile, _
                Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, _
                Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
        Next
    End Sub

    Private Sub btnImportaSeleccion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportaSeleccion.Click

        accion = "Importando..."
        lbCargando.Text = accion
        Panel10.Visible = True
        cbTipoFacturaText = cbTipoFactura.Text
        numImportados = 0
        setCodIncidencia()

        bloqueaBotones()
        ' A new list is created on every click so paths from an earlier selection are not imported
        ' again.
        lbFicheros = New List(Of String)
        ' Clearing FileName keeps the dialog from proposing the previous selection.
        OpenFileDialog1.FileName = ""

        ' bloqueaBotones has already run at this point, so a cancelled dialog must hide the panel
        ' and reactivate the buttons itself, or the form stays locked.
        If Not OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Panel10.Visible = False
            activaBotones()
            Exit Sub
        End If


        If OpenFileDialog1.FileNames.Length = 0 Then
            Panel10.Visible = False
            activaBotones()
            Exit Sub
        End If

        ' Añade cada fichero seleccionado a la lista.
        For Each fichero As String In OpenFileDialog1.FileNames
            lbFicheros.Add(fichero)
        Next

        ' The worker starts only when lbFicheros holds at least one path.
        ImportaSeleccionbg.RunWorkerAsync()


    End Sub

    ''' <summary>
    ''' Imports every .xml at the top level of carpetaXML after the user confirms. Each file is read
    ''' twice: once as raw text for the Xml column and once into a DataSet for its tables. Each
    ''' factura row then either becomes one FacturasXML row or is skipped with a message.
    ''' erroresImportacion is set when a file is rejected, when the user declines, or when any
    ''' exception reaches the outer Catch.
    ''' </summary>
    Private Sub ImportaDefecto()

        Try

            ' Every command below runs on Datos.db, so the connection step has to come first.
            Datos.conectar()



            ' A ListBox that is never displayed serves as a plain in-memory list of the file
            ' paths.
            Dim Listado As New ListBox
            Listado.Items.Clear()

            For Each foundFile As String In My.Computer.FileSystem.GetFiles _
                (carpetaXML, FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                Listado.Items.Add(foundFile)
            Next

            Dim numeroFicheros As Integer

            numeroFicheros = Listado.Items.Count
            erroresImportacion = False

            ' For an empty folder erroresImportacion stays False and the method returns before the
            ' confirmation question.
            If Listado.Items.Count = 0 Then
                MessageBox.Show("No hay ficheros en esta ruta", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            ' Answering No skips the whole loop, and erroresImportacion is set at the Else branch
            ' below.
            Dim resp As DialogResult = MessageBox.Show("¿Desea importar " & Listado.Items.Count & " ficheros?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

            If resp = Windows.Forms.DialogResult.Yes Then

                ' The incidence table is loaded once for the run. vista is then filtered by Codigo
                ' to fetch the Texto of each incidence found, instead of querying per invoice.
                Dim SelectTMP As New SqlCommand("SELECT * FROM IncidenciasXMLFacturas", Datos.db)
                Dim adaptadorTMP As New SqlDataAdapter(SelectTMP)
                Dim comandosTMP As New SqlCommandBuilder(adaptadorTMP)
                Dim datosTMP As New DataTable
                adaptadorTMP.Fill(datosTMP)
                Dim vista As New DataView(datosTMP)

                Dim indice As Integer
                For indice = 0 To Listado.Items.Count - 1

                    Dim strFichXML As SqlXml 'Contendrá el fichero xml a insertar
                    Dim fichero As New IO.FileInfo(Listado.Items(indice).ToString)
                    Dim nombreFichero As String
                    Dim fecha As Date
                    Dim tipo, estado, fichero_xml As String
                    ' porParte records whether the DataSet read succeeded. When it is False, the
                    ' file's invoices are not processed.
                    Dim porParte As Boolean = True

                    textoIncidencias = ""

                    ' The full file text is kept in fichero_xml for the Xml column of FacturasXML.
                    ' A file that is not well-formed XML is reported and skipped.
                    Try
                        Using lectorXML As New XmlTextReader(fichero.FullName)
                            strFichXML = New SqlXml(lectorXML)
                            fichero_xml = strFichXML.Value
                        End Using
                    Catch ex As XmlException
                        erroresImportacion = True
                        MessageBox.Show("El fichero " & fichero.Name & " no es el tipo de fichero esperado.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        Continue For
                    End Try
                    ' Only the string in fichero_xml is kept. The SqlXml object is released once
                    ' its text has been taken.
                    strFichXML = Nothing

                    Dim dsXML As New DataSet
                    ' A file that passed the raw XML read can still fail here. It is reported,
                    ' flagged as an error and skipped through porParte.
                    If Not Utilidades.OBJ().ReadXMLFromPath(dsXML, fichero.FullName, "") Then
                        erroresImportacion = True
                        MessageBox.Show("El fichero " & fichero.Name & " no es el tipo de fichero esperado.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        porParte = False
                    End If

                    If porParte Then

                        Dim TipoFactura As String = ""
                        nombreFichero = fichero.Name

                        'Obtengo los datos del fichero Q1
                        If Not dsXML.Tables.Contains("datosempresaemisora") Then
                            MessageBox.Show("El fichero no contiene información acerca de la empresa emisora.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                            erroresImportacion = True
                            Continue For
                        End If

                        ' The checks above and below skip the whole file and flag an error in
                        ' three cases: the datosempresaemisora table is missing, the factura table
                        ' is missing, or the first cabecera row has CodProceso "33".
                        If Not dsXML.Tables.Contains("factura") Then
                            MessageBox.Show("El fichero no contiene facturas.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                            erroresImportacion = True
                            Continue For
                        End If

                        If dsXML.Tables("cabecera")(0)("CodProceso") = "33" Then
                            MessageBox.Show("Opción no permitida para Facturas Tipo 33.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                            erroresImportacion = True
                            Continue For
                        End If

                        Dim codCliente As Integer
                        Dim fechaFactura As Date

                        ' The issuing company code comes from the first cabecera row. A
                        ' non-numeric value makes CInt throw, and the outer Catch then ends the
                        ' run, so no later file is processed.
                        Dim codEmisora As Integer = CInt(dsXML.Tables("cabecera")(0)("empresaemisora"))

                        ' Each invoice in the file is handled on its own. A single file can yield
                        ' several inserted rows, several duplicates or a mix of both.
                        For Each rowFila As DataRow In dsXML.Tables("factura").Rows

                            Dim comando As SqlCommand
                            Dim existe As String

                            'Para cada fila vaciamos el incidencias
                            textoIncidencias = ""
                            Dim cups As String
                            Dim numFactura As String
                            Dim pseudoFactura As String
                            numFactura = rowFila.Item("numfactura").ToString

                            ' NumPseudoFactura is optional. When the column is absent, Item throws
                            ' and the value becomes an empty string, which then takes part in the
                            ' duplicate check as "".
                            Try
                                pseudoFactura = rowFila.Item("NumPseudoFactura").ToString
                            Catch ex As Exception
                                pseudoFactura = ""
                            End Try

                            ' An invoice counts as a duplicate when a row matches on company,
                            ' invoice number, issuer and pseudo-invoice number together.
                            ' ExecuteScalar gives Nothing when no row matches, which sends the
                            ' invoice down the import branch.
                            comando = New SqlCommand("Select * from FacturasXML where Empresa=@empresa and NumFactura = @numFac and codEmisora=@codEmisora and PseudoFactura=@PseudoFactura", Datos.db)
                            comando.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = numFactura
                            comando.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = codEmisora
                            comando.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                            comando.Parameters.Add("@PseudoFactura", SqlDbType.NVarChar).Value = pseudoFactura

                            existe = CStr(comando.ExecuteScalar())

                            If existe Is Nothing Then 'NO ESTA REPETIDO
                                Dim importarFactura As Boolean = True

                                ' tipofactura maps "01" to Normal, "11" to Pseudofactura and "99"
                                ' to Agregada, all of type Peaje. Any other code, for example
                                ' "05", becomes "Sin tipo" with code "00" and is still imported.
                                TipoFactura = rowFila.Item("tipofactura").ToString
                                cups = rowFila.Item("cups").ToString
                                fechaFactura = CDate(rowFila.Item("fecfactura").ToString)

                                Dim tipoFacturaCodigo As String
                                Select Case TipoFactura.ToString
                                    Case "01"
                                        tipo = "Peaje"
                                        tipoFacturaCodigo = "Normal"
                                    Case "11"
                                        tipo = "Peaje"
                                        tipoFacturaCodigo = "Pseudofactura"
                                    Case "99"
                                        tipo = "Peaje"
                                        tipoFacturaCodigo = "Agregada"
                                    Case Else
                                        tipo = "Sin tipo"
                                        tipoFacturaCodigo = "00"
                                End Select


                                ' Every type except Pseudofactura passes this test, and a
                                ' pseudo-invoice passes only when B703211() returns 1. For
                                ' example, type "11" with B703211() returning 0 shows the message
                                ' below and inserts nothing. VB Or does not short-circuit, so
                                ' B703211 is called even when the first side is already True.
                                If tipoFacturaCodigo <> "Pseudofactura" Or B703211() = 1 Then

                                    ' With B703211() returning 1, an aggregated invoice is skipped
                                    ' when any FacturasXML row of this company already has the
                                    ' same PseudoFactura, or when the issuer code is 234. Only
                                    ' @empresa and @PseudoFactura appear in the query text.
                                    If tipoFacturaCodigo = "Agregada" And B703211() = 1 Then 'Para las agregadas solo lo importo si no he importado ya una pseudofactura
                                        Dim comandoPF As New SqlCommand("Select * from FacturasXML where Empresa=@empresa and PseudoFactura=@PseudoFactura", Datos.db)
                                        comandoPF.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = numFactura
                                        comandoPF.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = codEmisora
                                        comandoPF.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                                        comandoPF.Parameters.Add("@PseudoFactura", SqlDbType.NVarChar).Value = pseudoFactura

                                        Dim existePF As String

                                        existePF = CStr(comandoPF.ExecuteScalar())

                                        If Not existePF Is Nothing Then
                                            importarFactura = False
                                        End If

                                        If codEmisora = 234 Then
                                            importarFactura = False
                                        End If

                                    End If
                                    If importarFactura Then

                                        ' Each invoice starts as Abierto. It turns Rechazado only
                                        ' if the issuer, destination or CUPS check fails below.
                                        estado = "Abierto"

                                        fecha = Date.Now.Date

                                        Dim cmdCliente As SqlCommand
                                        Dim cupsTratado As String

                                        ' The CUPS is cut to 20 characters and used as a LIKE
                                        ' prefix. A 22-character value therefore matches any
                                        ' stored CUPS that starts with its first 20 characters.
                                        If cups.Length > 20 Then
                                            cupsTratado = cups.Substring(0, 20)
                                        Else
                                            cupsTratado = cups
                                        End If

                                        cmdCliente = New SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Alta'", Datos.db)
                                        cmdCliente.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cupsTratado & "%"
                                        cmdCliente.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa

                                        ' CInt(Nothing) is 0, so when no active (Alta) subscriber
                                        ' exists the code falls back to subscribers marked Baja,
                                        ' newest FechaBaja first. If neither lookup finds one, 0
                                        ' is stored as the client code.
                                        codCliente = CInt(cmdCliente.ExecuteScalar)
                                        If codCliente = 0 Then
                                            cmdCliente = New SqlCommand("Select CodAbonado from Abonados where empresa=@empresa and CUPS like @cups and condAbo='Baja' order by Abonados.FechaBaja desc", Datos.db)
                                            cmdCliente.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cupsTratado & "%"
                                            cmdCliente.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa

                                            codCliente = CInt(cmdCliente.ExecuteScalar)
                                        End If


                                        ' cod_incidencia keeps only the first failed check, while
                                        ' textoIncidencias collects the text of every failed
                                        ' check. For example, an unknown issuer plus an unknown
                                        ' CUPS gives code 1, Rechazado, and the texts for codes 1
                                        ' and 3 joined with ". ".
                                        Dim cod_incidencia As Integer = 0
                                        Dim comando2, comando3, comando4 As SqlCommand
                                        Dim codEmisoraStr As String = ""

                                        codEmisoraStr = codEmisora

                                        ' Checks that the issuing company is registered as a
                                        ' distributor for this company. A missing row is incidence
                                        ' 1.
                                        comando2 = New SqlCommand("select empresa from EmpresasDistribuidoras where empresa=" & Datos.CodigoEmpresa & " and codigo=" & codEmisoraStr & "", Datos.db)
                                        Dim resultSearch As Object = comando2.ExecuteScalar

                                        If resultSearch Is Nothing Then
                                            ' vista(0) is the first row left after filtering. The
                                            ' incidence table therefore needs a row for each
                                            ' Codigo used here.
                                            vista.RowFilter = "Codigo=1"
                                            If cod_incidencia = 0 Then
                                                cod_incidencia = 1
                                                estado = "Rechazado"
                                            End If
                                            textoIncidencias += vista(0)("Texto") & ". "
                                        End If

                                        Dim empresaDestino As String = ""
                                        empresaDestino = dsXML.Tables("cabecera")(0)("empresadestino").ToString
                                        ' The destination company from the header must exist among
                                        ' this company's Comercializadoras. If it does not, the
                                        ' invoice gets incidence 2.
                                        comando3 = New SqlCommand("select empresa from Comercializadoras where empresa=" & Datos.CodigoEmpresa & " and codigo=@codigo", Datos.db)
                                        comando3.Parameters.Add("@codigo", SqlDbType.NVarChar).Value = empresaDestino
                                        resultSearch = comando3.ExecuteScalar

                                        If resultSearch Is Nothing Then
                                            vista.RowFilter = "Codigo=2"
                                            If cod_incidencia = 0 Then
                                                cod_incidencia = 2
                                                estado = "Rechazado"
                                            End If
                                            textoIncidencias += vista(0)("Texto") & ". "
                                        End If

                                        'Comprobar que el Cups es Correcto
                                        comando4 = New SqlCommand("select cups from abonados where empresa=" & Datos.CodigoEmpresa & " and cups like @cups", Datos.db)
                                        comando4.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cupsTratado & "%"
                                        resultSearch = comando4.ExecuteScalar

                                        ' This check ignores condAbo, so a subscriber in either
                                        ' Alta or Baja state with the same CUPS prefix satisfies
                                        ' it. Failing it is incidence 3.
                                        If resultSearch Is Nothing Then
                                            vista.RowFilter = "Codigo=3"
                                            If cod_incidencia = 0 Then
                                                cod_incidencia = 3
                                                estado = "Rechazado"
                                            End If
                                            textoIncidencias += vista(0)("Texto") & ". "
                                        End If

                                        'Comprobamos la clase de la factura
                                        Dim clasefact As String = ""
                                        ' A missing clasefact column counts as "N". Any other
                                        ' value adds incidence 10 but leaves estado unchanged. So
                                        ' an invoice with clasefact "R" and no other problem is
                                        ' stored as Abierto with code 10 and copied to Aceptados.
                                        Try
                                            clasefact = rowFila.Item("clasefact").ToString
                                        Catch ex As Exception
                                            clasefact = "N"
                                        End Try

                                        If clasefact <> "N" Then
                                            vista.RowFilter = "Codigo=10"
                                            If cod_incidencia = 0 Then
                                                cod_incidencia = 10
                                            End If
                                            textoIncidencias += vista(0)("Texto") & ". "
                                        End If

                                        'insertamos el fichero xml en la tabla correspondiente
                                        Dim insertaXML As New SqlCommand("INSERT into FacturasXML VALUES (@empresa, @nombre, @fecha, @tipo, @codTipo, @estado, @cups, @codCliente, @codEmisora, @numFac, @feChaFactura, @fichero, @codigoIncidencia, @textoIncidencia,@PseudoFactura)", Datos.db)
                                        ' Parameters are matched by name, so the order of the Add
                                        ' calls does not matter. The VALUES list, though, is
                                        ' positional and must follow the column order of
                                        ' FacturasXML. @fichero ends up holding fichero_xml, the
                                        ' full text read at the start of the file loop.
                                        insertaXML.Parameters.Add("@nombre", SqlDbType.NVarChar).Value = nombreFichero.ToString
                                        insertaXML.Parameters.Add("@fecha", SqlDbType.DateTime).Value = fecha
                                        insertaXML.Parameters.Add("@estado", SqlDbType.NVarChar).Value = estado
                                        insertaXML.Parameters.Add("@tipo", SqlDbType.NVarChar).Value = tipo
                                        insertaXML.Parameters.Add("@codTipo", SqlDbType.NVarChar).Value = tipoFacturaCodigo
                                        insertaXML.Parameters.Add("@cups", SqlDbType.NVarChar).Value = cups
                                        insertaXML.Parameters.Add("@codCliente", SqlDbType.Int).Value = codCliente
                                        insertaXML.Parameters.Add("@codEmisora", SqlDbType.NVarChar).Value = codEmisora
                                        insertaXML.Parameters.Add("@numFac", SqlDbType.NVarChar).Value = numFactura
                                        insertaXML.Parameters.Add("@fechaFactura", SqlDbType.DateTime).Value = fechaFactura
                                        insertaXML.Parameters.AddWithValue("@fichero", SqlDbType.Xml).Value = fichero_xml
                                        insertaXML.Parameters.Add("@codigoIncidencia", SqlDbType.Int).Value = cod_incidencia
                                        insertaXML.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                                        insertaXML.Parameters.Add("@textoIncidencia", SqlDbType.NVarChar).Value = textoIncidencias
                                        insertaXML.Parameters.Add("@PseudoFactura", SqlDbType.NVarChar).Value = pseudoFactura

                                        insertaXML.ExecuteNonQuery()

                                        ' The counter goes up only after ExecuteNonQuery returns.
                                        ' A failed insert throws to the outer Catch first.
                                        numImportados += 1

                                        'Cuando ya se ha insertado en la base de datos, lo copiamos en la ruta correspondiente.
                                        'En este caso será una ruta estática.

                                        Dim xmlDoc As XmlDocument
                                        Dim xmlDoc2 As XmlDocument

                                        ' Codes 0 and 10 go to Aceptados, and codes 1, 2 and 3 go
                                        ' to Rechazados. The path is built from the current year,
                                        ' month and day without zero padding, for example
                                        ' FacturasXML\year-3\year-3-5\Aceptados for the fifth day
                                        ' of month 3.
                                        If cod_incidencia = 0 Or cod_incidencia = 10 Then

                                            xmlDoc = New XmlDocument
                                            ' The file is reloaded and re-saved through
                                            ' XmlDocument rather than copied byte for byte. For a
                                            ' file with several invoices, each later save
                                            ' overwrites the copy of the same name, and the source
                                            ' in carpetaXML stays where it is.
                                            xmlDoc.Load(fichero.FullName)

                                            If Not Directory.Exists(Datos.AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados") Then
                                                Directory.CreateDirectory(Datos.AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados")
                                            End If
                                            xmlDoc.Save(Datos.AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Aceptados\" & fichero.Name)
                                            xmlDoc = Nothing
                                        Else
                                            xmlDoc2 = New XmlDocument
                                            xmlDoc2.Load(fichero.FullName)
                                            If Not Directory.Exists(Datos.AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados") Then
                                                Directory.CreateDirectory(Datos.AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados")
                                            End If
                                            xmlDoc2.Save(Datos.AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Rechazados\" & fichero.Name)
                                            xmlDoc2 = Nothing
                                        End If
                                    Else
                                        ' Reached only for aggregated invoices that were skipped
                                        ' by the pseudo-invoice or issuer 234 test above.
                                        MessageBox.Show("La pseudofactura " & pseudoFactura.ToString & " Ya se ha importado en un B7032-11. No se procesará.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                    End If
                                Else
                                    MessageBox.Show("El fichero " & nombreFichero.ToString & " tiene facturas Q1. No se procesarán.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                End If

                            Else 'SI QUE ESTA REPETIDO
                                ' A duplicate is not inserted. A copy goes to the dated Repetidos
                                ' folder, and the loop moves on to the file's next invoice.
                                MessageBox.Show("El fichero " & nombreFichero.ToString & " ya está en la base de datos.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

                                Dim xmlRepite As New XmlDocument
                                xmlRepite.Load(fichero.FullName)
                                If Not Directory.Exists(Datos.AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos") Then
                                    Directory.CreateDirectory(Datos.AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos")
                                End If
                                xmlRepite.Save(Datos.AppPath(True) & "FacturasXML\" & Date.Now.Year & "-" & Date.Now.Month & "\" & Date.Now.Year & "-" & Date.Now.Month & "-" & Date.Now.Day & "\Repetidos\" & fichero.Name)
                                xmlRepite = Nothing
                            End If
                        Next
                    End If
                    ' These per-file references are cleared before the next path so nothing from
                    ' one file carries into the next.
                    fichero = Nothing
                    strFichXML = Nothing
                    fichero_xml = Nothing
                Next
            Else
                ' Reached when the user answers No to the confirmation, so the run counts as not
                ' completed.
                erroresImportacion = True
            End If
            Listado.Items.Clear()
            Listado = Nothing
            ' The grid is reloaded only when the run reaches this point. The early Exit Sub
            ' branch for an empty folder skips it.
            CargaGrid()

        Catch ex As Exception
            ' Any unexpected failure, whether in the database, a file or a conversion, ends the
            ' whole run here. Files not yet processed are skipped, and CargaGrid is not called.
            MessageBox.Show(ex.Message, "Welnerio")
            erroresImportacion = True
        End Try
    End Sub


End Class
