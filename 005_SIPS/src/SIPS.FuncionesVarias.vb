' Handles the SIPS form's startup and shutdown, converts province codes to names, and locks the
' search tab while a transfer runs. It also records transferred CUPS in the SIGE database,
' prepares a temporary readings table, loads delimited text into a DataTable, resets filters, and
' runs the CUPS transfer loops. Most features exist twice: a base set and a V1 set with the same
' logic but their own controls, background workers, page cache (toddo / toddoV1), current page,
' potenciales flag and traspasados counter. Form1_Load must run first, because it sets the mode,
' opens the SIGE connection when needed and fills the combos that limpiarFiltros later indexes.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports C1.Win.C1TrueDBGrid
Imports C1.C1Excel
Imports System.IO
Imports System.ComponentModel

Partial Public Class SIPS
    Inherits System.Windows.Forms.Form

#Region "Declaraciones"

    ''' <summary>
    ''' Asks every background worker of both tab sets to cancel. CancelAsync only raises
    ''' CancellationPending, so each worker has to check it and stop itself. On Error Resume Next
    ''' keeps the form closing if a worker rejects cancellation, since CancelAsync throws when
    ''' WorkerSupportsCancellation is False.
    ''' </summary>
    Private Sub Main_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        CargarGridBG.CancelAsync()
        ImportarExcelBG.CancelAsync()
        BuscarExcelBG.CancelAsync()
        CargarRevisionBG.CancelAsync()
        TraspasarBG.CancelAsync()
        CargarGridBG.CancelAsync()
        ExportarInfoBG.CancelAsync()

        CargarGridBGV1.CancelAsync()
        ImportarExcelBGV1.CancelAsync()
        BuscarExcelBGV1.CancelAsync()
        TraspasarBGV1.CancelAsync()
        CargarGridBGV1.CancelAsync()
        ExportarInfoBGV1.CancelAsync()
    End Sub
#End Region

    ''' <summary>
    ''' Reads the company code from the command line, loads INI settings, then picks standalone or
    ''' integrated mode. Independiente is cleared first, so the standalone branch runs only if the
    ''' flag is True after cargarDatosINI returns.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Independiente = False
            Dim codEmpresa As String = ""
            ' Command() returns all command-line arguments as one string, which is empty when the
            ' program starts without arguments.
            codEmpresa = Command()

            Datos.cargarDatosINI()
            ' Setting a tab page's Parent to Nothing removes it from its TabControl, which hides
            ' the tab.
            TabUtilidades.Parent = Nothing

            ' Standalone mode never calls conectarSIGE. It defaults the company to "1" and removes
            ' the transfer tab, the revision tab and the transfer buttons, which are the features
            ' that write to dbSIGE.
            If Independiente Then
                If codEmpresa = "" Then codEmpresa = "1"
                ToolBar.Visible = True
                btnImportarCups.Visible = False
                TraspasoClientes.Parent = Nothing
                tabRevision.Parent = Nothing

                btnTraspasarSeleccionadosBus.Visible = False
                btnTraspasarMostradosBus.Visible = False
                btnTraspasarConsumosDetalleBus.Visible = False
            Else
                ' Integrated mode connects to SIGE and stores the code as given, even if empty;
                ' the check below rejects an empty code.
                conectarSIGE()
                CodigoEmpresa = codEmpresa
            End If

            ' Only integrated mode can reach this with an empty code, because standalone mode
            ' already defaulted it to "1". End stops the whole application at once.
            If codEmpresa = "" Then
                MessageBox.Show("Error abriendo SIPS. Faltan parámetros de entrada.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
                End
            End If

            cargarComboTarifa()

            cargarComboProvincia()

            cargarComboDistribuidoraRev()

            cargarComboDistribuidora()


            ' arrancando stays True until every combo above has been filled.
            arrancando = False

            ' Any versionSIPS other than exactly "V1", including an empty one, removes the V1
            ' search tab.
            If versionSIPS <> "V1" Then
                tabBuscarV1.Parent = Nothing
            End If


        Catch ex As Exception
            ' An exception at any step shows its message and leaves the form open in whatever
            ' state the earlier steps reached.
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

#Region "Funciones varias"
    ''' <summary>
    ''' Maps a two-digit, zero-padded province code from "01" to "52" to its name. For example "08"
    ''' gives "Barcelona", while "8" or "53" fall to Case Else and give "". A Nothing code raises on
    ''' ToString inside the Try, and the message box shows it.
    ''' </summary>
    Private Function getProvincia(ByVal codigo As String) As String
        Try
            If codigo.ToString = "" Then
                getProvincia = ""
                Exit Function
            End If

            Select Case codigo
                Case "01"
                    getProvincia = "Álaba"
                Case "02"
                    getProvincia = "Albacete"
                Case "03"
                    getProvincia = "Alicante"
                Case "04"
                    getProvincia = "Almería"
                Case "05"
                    getProvincia = "Ávila"
                Case "06"
                    getProvincia = "Badajoz"
                Case "07"
                    getProvincia = "Islas Baleares"
                Case "08"
                    getProvincia = "Barcelona"
                Case "09"
                    getProvincia = "Burgos"
                Case "10"
                    getProvincia = "Cáceres"
                Case "11"
                    getProvincia = "Cádiz"
                Case "12"
                    getProvincia = "Castellón"
                Case "13"
                    getProvincia = "Ciudad Real"
                Case "14"
                    getProvincia = "Córdoba"
                Case "15"
                    getProvincia = "A Coruña"
                Case "16"
                    getProvincia = "Cuenca"
                Case "17"
                    getProvincia = "Girona"
                Case "18"
                    getProvincia = "Granada"
                Case "19"
                    getProvincia = "Guadalajara"
                Case "20"
                    getProvincia = "Gipuzkoa"
                Case "21"
                    getProvincia = "Huelva"
                Case "22"
                    getProvincia = "Huesca"
                Case "23"
                    getProvincia = "Jaén"
                Case "24"
                    getProvincia = "León"
                Case "25"
                    getProvincia = "Lleida"
                Case "26"
                    getProvincia = "La Rioja"
                Case "27"
                    getProvincia = "Lugo"
                Case "28"
                    getProvincia = "Madrid"
                Case "29"
                    getProvincia = "Málaga"
                Case "30"
                    getProvincia = "Murcia"
                Case "31"
                    getProvincia = "Navarra"
                Case "32"
                    getProvincia = "Ourense"
                Case "33"
                    getProvincia = "Asturias"
                Case "34"
                    getProvincia = "Palencia"
                Case "35"
                    getProvincia = "Las Palmas"
                Case "36"
                    getProvincia = "Pontevedra"
                Case "37"
                    getProvincia = "Salamanca"
                Case "38"
                    getProvincia = "Santa Cruz de Tenerife"
                Case "39"
                    getProvincia = "Cantabria"
                Case "40"
                    getProvincia = "Segovia"
                Case "41"
                    getProvincia = "Sevilla"
                Case "42"
                    getProvincia = "Soria"
                Case "43"
                    getProvincia = "Tarragona"
                Case "44"
                    getProvincia = "Teruel"
                Case "45"
                    getProvincia = "Toledo"
                Case "46"
                    getProvincia = "Valencia"
                Case "47"
                    getProvincia = "Valladolid"
                Case "48"
                    getProvincia = "Bizkaia"
                Case "49"
                    getProvincia = "Zamora"
                Case "50"
                    getProvincia = "Zaragoza"
                Case "51"
                    getProvincia = "Ceuta"
                Case "52"
                    getProvincia = "Melilla"
                Case Else
                    getProvincia = ""
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
            getProvincia = False
        End Try
    End Function
    ''' <summary>
    ''' Passing True disables every search and transfer control and records the state in bloqueado;
    ''' passing False enables them again. Each control gets Not valor, so all of them always switch
    ''' together.
    ''' </summary>
    Private Sub bloquearTabTraspaso(ByVal valor As Boolean)
        bloqueado = valor
        btnTraspasarMostradosBus.Enabled = Not valor
        btnTraspasarSeleccionadosBus.Enabled = Not valor
        Buscar.Enabled = Not valor
        btnLimpiarBus.Enabled = Not valor
        btnExportarBus.Enabled = Not valor
        btnImportarExcelBus.Enabled = Not valor
        btnConfigurar.Enabled = Not valor
        btnAnterior.Enabled = Not valor
        btnSiguiente.Enabled = Not valor


    End Sub
    ''' <summary>
    ''' Switches the V1 search and transfer controls the same way, but leaves bloqueado unchanged.
    ''' </summary>
    Private Sub bloquearTabTraspasoV1(ByVal valor As Boolean)
        Dim texto
        texto = valor
        btnTraspasarMostradosBusV1.Enabled = Not valor
        btnTraspasarSeleccionadosBusV1.Enabled = Not valor
        BuscarV1.Enabled = Not valor
        btnLimpiarBusV1.Enabled = Not valor
        btnExportarBusV1.Enabled = Not valor
        btnImportarExcelBusV1.Enabled = Not valor
        btnConfigurarV1.Enabled = Not valor
        btnAnteriorV1.Enabled = Not valor
        btnSiguienteV1.Enabled = Not valor
    End Sub

    ''' <summary>
    ''' Inserts the CUPS into SIPSTraspasados through dbSIGE, so it depends on the SIGE connection
    ''' opened in integrated mode. With no column list, SQL Server puts the single value into the
    ''' table's columns in order. Nothing is stored as an empty string. CommandTimeout 0 removes the
    ''' time limit, and any SQL error propagates to the caller because nothing here catches it.
    ''' </summary>
    Public Sub MarcarCupsTraspasado(cups As String)
        'graboaTraspasado
        Dim SQL As New SqlCommand
        SQL.Connection = dbSIGE
        SQL.CommandTimeout = 0

        SQL.CommandText = "INSERT into SIPSTraspasados values(@cups)"
        SQL.Parameters.AddWithValue("@cups", If(cups, ""))
        Dim ret As Integer

        ret = SQL.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Empties TMPlecturas on db, and if the DELETE fails for any reason, creates the table. As a
    ''' result the table exists and is empty after a normal run. ExecuteScalar on a DELETE simply
    ''' returns Nothing.
    ''' </summary>
    Private Sub crearTablaTemp()
        Dim SRCTMP As New SqlCommand
        SRCTMP.Connection = db
        SRCTMP.CommandTimeout = 0

        Try
            SRCTMP.CommandText = "Delete from TMPlecturas"
            SRCTMP.ExecuteScalar()
        Catch ex As Exception
            ' One row per CUPS, year, date range and period, with integer active, two reactive and
            ' power values plus the tariff text.
            SRCTMP.CommandText = "CREATE TABLE [dbo].[TMPlecturas] " & _
                                "([CUP] [NVARCHAR] (50)," & _
                                    "[año] [int], " & _
                                    "[inicio] [datetime], " & _
                                    "[fin] [datetime], " & _
                                    "[periodo] [int], " & _
                                    "[activa] [int], " & _
                                    "[reac1] [int], " & _
                                    "[reac2] [int], " & _
                                    "[pot] [int], " & _
                                    "[tarifa] [nvarchar] (50)) ;"
            SRCTMP.ExecuteNonQuery()
        End Try
    End Sub
    ''' <summary>
    ''' The first line supplies the column names, and each later line becomes one row of string
    ''' values split on Separador. For example, "CUPS;Tarifa" followed by "ES001;2.0A" with ';'
    ''' gives two columns and one row. A line with fewer fields leaves its remaining columns as
    ''' DBNull.
    ''' </summary>
    Private Function ConstruirDatatable(RutaCompletaArchivo As String, Separador As Char) As DataTable
        On Error GoTo fucker
        Dim datos() As String
        Dim fila As DataRow
        Dim i As Integer
        Dim dataTablaInfo As New DataTable("Tabla")
        Dim numero As Boolean = False

        Dim archivoLectura As System.IO.StreamReader

        ' File.OpenText reads the file as UTF-8 and raises an error, not Nothing, when the path
        ' does not exist.
        archivoLectura = File.OpenText(RutaCompletaArchivo)
        If archivoLectura Is Nothing Then Return dataTablaInfo
        datos = archivoLectura.ReadLine.Split(Separador)

        For i = 0 To datos.Length - 1
            ' A repeated header name makes Columns.Add throw DuplicateNameException. The handler
            ' skips that column, so the table ends up with fewer columns than the header line.
            dataTablaInfo.Columns.Add(New DataColumn(datos(i)))
        Next

        ' Peek returns -1 at end of stream, so reading stops after the last line, including a
        ' final line without a line break.
        Do While archivoLectura.Peek <> -1
            datos = archivoLectura.ReadLine.Split(Separador)
            fila = dataTablaInfo.NewRow

            For i = 0 To datos.Length - 1
                fila(i) = datos(i)
            Next

            dataTablaInfo.Rows.Add(fila)
        Loop

        archivoLectura.Close()

        Return dataTablaInfo
' Resume Next continues with the statement after the one that failed. An extra field beyond the
' last column is dropped this way instead of aborting the whole read.
fucker:
        Resume Next
    End Function
#Region "filtros"
    ''' <summary>
    ''' Puts the base filters back to their gray placeholder text and the first combo entry.
    ''' SelectedIndex 0 needs the combos to hold at least one item, which Form1_Load provides.
    ''' </summary>
    Private Sub limpiarFiltros()
        txtFiltroCUPS.Text = "CUPS..."
        txtFiltroCUPS.ForeColor = Color.Gray
        txtDis.Text = ""
        cmbFiltroDistribuidora.ForeColor = Color.Gray
        txtFiltroCiudad.Text = "Ciudad..."
        txtFiltroCiudad.ForeColor = Color.Gray
        txtFiltroProvincia.Text = "Provincia..."
        txtFiltroProvincia.ForeColor = Color.Gray
        txtFiltroCP.Text = "CP..."
        txtFiltroCP.ForeColor = Color.Gray
        txtTar.Text = ""
        cmbFiltroTarifa.ForeColor = Color.Gray

        cmbFiltroDistribuidora.SelectedIndex = 0
        cmbFiltroTarifa.SelectedIndex = 0
        cmbFiltroProvincia.ForeColor = Color.Gray
        cmbFiltroProvincia.SelectedIndex = 0

    End Sub
    ''' <summary>
    ''' Does the same reset for the V1 filters, which also include the name box.
    ''' </summary>
    Private Sub limpiarFiltrosV1()
        txtFiltroCUPSV1.Text = "CUPS..."
        txtFiltroCUPSV1.ForeColor = Color.Gray
        txtDisV1.Text = ""
        cmbFiltroDistribuidoraV1.ForeColor = Color.Gray
        txtFiltroNombreV1.Text = "Nombre..."
        txtFiltroNombreV1.ForeColor = Color.Gray
        txtFiltroCiudadV1.Text = "Ciudad..."
        txtFiltroCiudadV1.ForeColor = Color.Gray
        txtFiltroProvinciaV1.Text = "Provincia..."
        txtFiltroProvinciaV1.ForeColor = Color.Gray
        txtFiltroCPV1.Text = "CP..."
        txtFiltroCPV1.ForeColor = Color.Gray
        txtTarifaV1.Text = ""
        cmbFiltroTarifaV1.ForeColor = Color.Gray

        cmbFiltroDistribuidoraV1.SelectedIndex = 0
        cmbFiltroTarifaV1.SelectedIndex = 0
        cmbFiltroProvinciaV1.ForeColor = Color.Gray
        cmbFiltroProvinciaV1.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Revision filters are cleared to empty text with no placeholders, and the shared tarifa value
    ''' is cleared with them.
    ''' </summary>
    Private Sub limpiarFiltrosRev()
        txtRevCups.Text = ""
        txtRevDis.Text = ""
        txtRevNombre.Text = ""
        txtRevCiudad.Text = ""
        txtRevProvincia.Text = ""
        tarifa = ""
        cmbRevDis.SelectedIndex = 0
        cmbRevTarifa.SelectedIndex = 0
    End Sub
#End Region
#End Region
#Region "Gestion Traspaso"
    ''' <summary>
    ''' With seleccionados True, transfers the rows selected on the page shown. With False, it loads
    ''' every page and transfers each subscriber. Either way it acts only while potenciales is True,
    ''' and traspasados is zeroed at the start of each run.
    ''' </summary>
    Private Sub Traspasar(ByVal seleccionados As Boolean)
        Dim pos As Integer
        Try
            traspasados = 0
            If seleccionados Then
                ' Each selected grid row index is used directly as the position in Abonados of
                ' paginaMostrada.
                For Each pos In gridDatos.SelectedRows
                    If potenciales Then
                        TraspasarCup(toddo.Paginas(paginaMostrada).Abonados(pos).CUPS)
                    Else

                    End If
                Next
            Else
                Dim Pagina As Pagina
                Dim Abonado As Abonado

                ' cargarTodasPaginas runs before the loop, so walking toddo.Paginas covers the
                ' pages it loads.
                cargarTodasPaginas()
                For Each Pagina In toddo.Paginas
                    For Each Abonado In Pagina.Abonados
                        If potenciales Then
                            TraspasarCup(Abonado.CUPS)
                        Else
                        End If

                    Next
                Next
            End If

        Catch ex As Exception
            ' An exception ends the loop at that CUPS, and the CUPS already transferred in this
            ' run stay transferred.
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

#End Region
#Region "Gestion Traspaso V1"

    ''' <summary>
    ''' Applies the same selected-or-all rule to the V1 grid, page cache, current page,
    ''' potencialesV1 flag and traspasadosV1 counter.
    ''' </summary>
    Private Sub TraspasarV1(ByVal seleccionadosV1 As Boolean)
        Dim posV1 As Integer
        Try
            traspasadosV1 = 0
            If seleccionadosV1 Then
                For Each posV1 In gridDatosV1.SelectedRows

                    If potencialesV1 Then
                        TraspasarCupV1(toddoV1.Paginas(paginaMostradaV1).Abonados(posV1).CUPS)
                    Else

                    End If
                Next
            Else

                Dim PaginaV1 As Pagina
                Dim AbonadoV1 As Abonado

                ' Loads every V1 page first so the loop below walks the full toddoV1.Paginas.
                cargarTodasPaginasV1()

                For Each PaginaV1 In toddoV1.Paginas
                    For Each AbonadoV1 In PaginaV1.Abonados
                        If potencialesV1 Then
                            TraspasarCupV1(AbonadoV1.CUPS)
                        Else

                        End If

                    Next
                Next


            End If

        Catch ex As Exception
            ' As in the base version, a failure stops the V1 run part way through, and earlier
            ' transfers are kept.
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
        End Try
    End Sub


#End Region

End Class
