' Builds the monthly fraud billing XML file for one customer as soon as the form loads. It reads
' the FraudesMesesConsumos row for CodigoEmpresa, cliente, año and mes, copies its values into a
' FACTURACION object wrapped in DI_FACTURACION_PEAJES_FRAUDE, and serializes that to FPFR_ file
' under the application path. The file is then checked against the XSD in FicherosXSD and deleted
' if it fails. validarXML and its event handler share the errorValidacion flag. Those fields must
' be set before the form is shown, because every path ends by closing the form.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Xml.Schema

Partial Public Class frmCNMC

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Set only by the validation handler and reset at the start of each validarXML call, so it
    ''' reflects just the latest check.
    ''' </summary>
    Public errorValidacion As Boolean

    Private Sub cnmc_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Generation runs inside Load, so simply opening this form creates the file and then
        ' closes the form.
        CrearFicheroCNMC()

    End Sub

    Public Sub CrearFicheroCNMC()
        Try
            ' The Total column sums the four billing amounts with isnull, so a NULL amount counts
            ' as zero. Only the first returned row is used later.
            Dim cmsact As New SqlCommand("Select FraudesMesesConsumos.*,isnull(FacturacionPotencia,0) + isnull(FacturacionEnergia,0)+isnull(FacturacionEnergiaReactiva,0) + isnull(FacturacionExcesosPotencia,0) as Total from FraudesMesesConsumos where empresa = @empresa and Cliente=@abonado and Año=@año and Mes=@mes", db)
            cmsact.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmsact.Parameters.Add("@abonado", SqlDbType.Int).Value = cliente
            cmsact.Parameters.Add("@año", SqlDbType.Int).Value = año
            cmsact.Parameters.Add("@mes", SqlDbType.Int).Value = mes

            Dim adp As New SqlDataAdapter(cmsact)
            Dim cmdbact As New SqlCommandBuilder(adp)

            Dim dtact As New DataTable

            adp.Fill(dtact)

            ' With no matching month, the user is told there is nothing to export and the form
            ' closes before any file is written.
            If dtact.Rows.Count = 0 Then
                MessageBox.Show("No hay información que exportar", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Me.Close()
                Return
            End If

            Dim ficheroCNMC As New Pruebas.DI_FACTURACION_PEAJES_FRAUDE
            Dim factura As New Pruebas.FACTURACION
            factura.DIFR_CODIGO_EMPRESA = CDbl(codigoEmpresaDistribuidora)
            ' The year comes from the row itself, while the month comes from the mes field used in
            ' the query.
            factura.DIFR_AÑO_FACTURACION = dtact.Rows(0)("Año")
            factura.DIFR_MES_FACTURACION = mes
            ' The tariff code returned as text is converted implicitly to Decimal. A non-numeric
            ' code throws here and ends in the outer Catch.
            factura.DIFR_CODIGO_TARIFA = getCodigoTarifa(dtact.Rows(0)("Tarifa"))
            factura.DIFR_CODIGO_IDENTIFICADOR = dtact.Rows(0)("CodigoIdentificador")
            factura.DIFR_TIPO_IDENTIFICADOR = dtact.Rows(0)("TipoIdentificador")
            ' Contracted and billed powers are passed through RoundSys with 3 decimals; energies
            ' and amounts below are taken as stored.
            factura.DIFR_POTENCIA_CONTRATADA_PH1 = RoundSys(dtact.Rows(0)("Pot1"), 3)
            factura.DIFR_POTENCIA_CONTRATADA_PH2 = RoundSys(dtact.Rows(0)("Pot2"), 3)
            factura.DIFR_POTENCIA_CONTRATADA_PH3 = RoundSys(dtact.Rows(0)("Pot3"), 3)
            factura.DIFR_POTENCIA_CONTRATADA_PH4 = RoundSys(dtact.Rows(0)("Pot4"), 3)
            factura.DIFR_POTENCIA_CONTRATADA_PH5 = RoundSys(dtact.Rows(0)("Pot5"), 3)
            factura.DIFR_POTENCIA_CONTRATADA_PH6 = RoundSys(dtact.Rows(0)("Pot6"), 3)

            factura.DIFR_POTENCIA_A_FACTURAR_PH1 = RoundSys(dtact.Rows(0)("PotFactP1"), 3)
            factura.DIFR_POTENCIA_A_FACTURAR_PH2 = RoundSys(dtact.Rows(0)("PotFactP2"), 3)
            factura.DIFR_POTENCIA_A_FACTURAR_PH3 = RoundSys(dtact.Rows(0)("PotFactP3"), 3)
            ' valorNumerico turns a NULL column into 0, so a missing period energy is written as
            ' zero rather than failing the Decimal assignment.
            factura.DIFR_ENERGIA_PH1 = valorNumerico(dtact.Rows(0)("EnergiaP1"))
            factura.DIFR_ENERGIA_PH2 = valorNumerico(dtact.Rows(0)("EnergiaP2"))
            factura.DIFR_ENERGIA_PH3 = valorNumerico(dtact.Rows(0)("EnergiaP3"))
            factura.DIFR_ENERGIA_PH4 = valorNumerico(dtact.Rows(0)("EnergiaP4"))
            factura.DIFR_ENERGIA_PH5 = valorNumerico(dtact.Rows(0)("EnergiaP5"))
            factura.DIFR_ENERGIA_PH6 = valorNumerico(dtact.Rows(0)("EnergiaP6"))
            factura.DIFR_ENERGIA_FACTURADA = valorNumerico(dtact.Rows(0)("EnergiaFacturada"))

            factura.DIFR_FACT_POTENCIA = valorNumerico(dtact.Rows(0)("FacturacionPotencia"))
            factura.DIFR_FACT_ENERGIA = valorNumerico(dtact.Rows(0)("FacturacionEnergia"))
            factura.DIFR_FACT_ENERGIA_REACTIVA = valorNumerico(dtact.Rows(0)("FacturacionEnergiaReactiva"))
            factura.DIFR_FACT_EXCESOS_POTENCIA = valorNumerico(dtact.Rows(0)("FacturacionExcesosPotencia"))
            factura.DIFR_TOTAL_FACTURACION = dtact.Rows(0)("Total")
            ficheroCNMC.FACTURACION = factura

            ' For example, año 2020, mes "3" and distributor code "45" give FPFR_202003.0045.xml.
            ' Both mes and the code must parse as integers, or the exception ends in the outer
            ' Catch.
            Dim rutaFichero As String = AppPath(True) + "FPFR_" + CStr(año) + Format(Integer.Parse(mes), "00") + "." + Format(Integer.Parse(codigoEmpresaDistribuidora), "0000") + ".xml"

            'Crear XML
            Dim escribir As New StreamWriter(rutaFichero)
            Dim mySerializer As New System.Xml.Serialization.XmlSerializer(ficheroCNMC.GetType)
            mySerializer.Serialize(escribir, ficheroCNMC)
            ' Closing the writer flushes the XML and releases the file before validarXML opens it
            ' and before it may be deleted.
            escribir.Close()

            ' A file that fails validation is removed, so a kept file is one that has passed the
            ' schema check.
            If Not validarXML(rutaFichero) Then
                MessageBox.Show("Hubo un error generando el fichero", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                File.Delete(rutaFichero)
            Else
                MessageBox.Show("Fichero creado correctamente." + vbCrLf + "Ruta: " + rutaFichero + "", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If

            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Maps a tariff to its CNE code through TarifasAccesoCNE. A blank CodigoCNE falls back to the
    ''' tariff number as text. With no joined row, or on any exception such as a non-numeric tarifa
    ''' for the Int parameter, the input is returned unchanged.
    ''' </summary>
    Private Function getCodigoTarifa(ByVal tarifa As String) As String
        Try
            Dim cmsact As New SqlCommand("Select (case isnull(ltrim(TarifasAccesoCNE.CodigoCNE),'') when '' then convert(nvarchar(20),FraudesMesesConsumos.Tarifa) else TarifasAccesoCNE.CodigoCNE End)  From FraudesMesesConsumos inner join TarifasAccesoCNE on FraudesMesesConsumos.empresa=TarifasAccesoCNE.empresa and FraudesMesesConsumos.Tarifa=TarifasAccesoCNE.Codigo  where FraudesMesesConsumos.empresa = @empresa and FraudesMesesConsumos.Tarifa = @tarifa ", db)
            cmsact.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmsact.Parameters.Add("@tarifa", SqlDbType.Int).Value = tarifa

            Dim adp As New SqlDataAdapter(cmsact)
            Dim dt As New DataTable
            adp.Fill(dt)
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0).Item(0).ToString
            Else
                Return tarifa
            End If
        Catch ex As Exception
            Return tarifa
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 for a NULL database value, as the total does, and otherwise the value itself.
    ''' </summary>
    Private Function valorNumerico(ByVal valor As Object) As Object
        If IsDBNull(valor) Then
            Return 0
        End If
        Return valor
    End Function

    ''' <summary>
    ''' Reads the whole file once with schema validation and returns False when the handler flags an
    ''' error or warning, or when reading throws. Loading the schema sits outside the Try, so a
    ''' missing XSD raises an exception that the caller's Catch receives.
    ''' </summary>
    Private Function validarXML(ByVal fichero As String) As Boolean
        errorValidacion = False

        'creamos los reader settings y agregamos la plantilla de 
        'validacion.
        Dim settings As New XmlReaderSettings()

        'para que valide contra esquema (xsd) debemos configurar la propiedad
        'XmlSchema
        Dim esquemaValidacion As String = System.IO.Path.Combine(AppPath(True) & "FicherosXSD\FPFR_aaaamm.eeee.xsd")
        Using lectorEsquema As XmlReader = XmlReader.Create(esquemaValidacion)
            settings.Schemas.Add(Nothing, lectorEsquema)
        End Using
        settings.ValidationType = ValidationType.Schema
        ' With this flag, warnings also reach the handler, so a warning alone makes the file fail.
        settings.ValidationFlags = XmlSchemaValidationFlags.ReportValidationWarnings

        AddHandler settings.ValidationEventHandler, AddressOf settings_ValidationEventHandler

        settings.IgnoreWhitespace = True
        settings.IgnoreComments = True

        Try
            Dim ruta As String = System.IO.Path.Combine(fichero)
            Using reader As XmlReader = XmlReader.Create(ruta, settings)
                While reader.Read()
                    ' The flag is checked after each node, so reading stops at the first node
                    ' after a reported problem.
                    If errorValidacion = True Then
                        Return False
                    End If
                End While
            End Using
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Registering this handler makes validation problems arrive as events rather than exceptions.
    ''' Each event, error or warning, marks the current check as failed.
    ''' </summary>
    Public Sub settings_ValidationEventHandler(ByVal sender As Object, ByVal e As ValidationEventArgs)
        errorValidacion = True
    End Sub

End Class
