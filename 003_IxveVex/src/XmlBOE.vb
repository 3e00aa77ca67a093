' Windows form that, as soon as it loads, writes one of six XML reports into an ITC606 folder
' beneath AppPath(True), picked by the value of opcionXMLBOE. Each report method reads every row
' of TmpBOE6062011_1 and the first row of Empresa. It copies the company's details into the
' EMPRESA and NOTIFICACION sections of a report object. For each table row it fills the band
' object named by that row's Banda text. Numeric cells are rounded in place with RoundSys to 4
' places before they are copied or divided. The finished object is then written with XmlSerializer
' to a file whose name carries the day's date. Each report method catches its own exceptions and
' shows the message, so a failure before serialization leaves no file.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports IxveVex.BOEXML

''' <summary>
''' All the work happens in the Load handler. Button1 only closes the form, which otherwise stays
''' open after a report has been written, with no confirmation shown.
''' </summary>
Public Class XmlBOE
    ''' <summary>
    ''' Runs once when the form is shown. The output folder has to exist before the Select picks a
    ''' report method, because every method ends by opening a StreamWriter inside that folder.
    ''' </summary>
    Private Sub XmlBOE_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' StreamWriter does not create missing directories; it throws for a path whose folder
            ' is absent. That is why the folder is made here, ahead of any report method.
            If Not Directory.Exists(AppPath(True) & "ITC606") Then
                Directory.CreateDirectory(AppPath(True) & "ITC606")
            End If
            ' opcionXMLBOE is set outside this form. 1 to 4 are the industrial, domestic, TUR and
            ' STUR reports. 5 is the domestic annual report and 6 the industrial annual one, so
            ' the numbering does not follow the order of the methods below. Any other value,
            ' including 0, writes nothing.
            Select Case opcionXMLBOE
                Case 1
                    CreaConsumidoresIndustriales()
                Case 2
                    CreaConsumidoresDomesticosML()
                Case 3
                    CreaConsumidoresDomesticosTUR()
                Case 4
                    CreaConsumidoresDomesticosSTUR()
                Case 5
                    CreaConsumidoresDomesticosAnual()
                Case 6
                    CreaConsumidoresIndustrialesAnual()
                Case Else
                    ' With no valid option there is nothing to produce, so the user is warned and
                    ' the form closes at once.
                    MessageBox.Show("No se ha seleccionado ninguna opción válida", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Me.Close()
            End Select
        Catch ex As Exception
            ' Each report method has its own Try/Catch, so in practice this only reports failures
            ' from the folder check or creation.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the industrial report (option 1): an Informacion object whose BANDASML group holds
    ''' bands IA to IG. Each row supplies client count, energy, power, tariff and invoicing totals
    ''' and tension limits for one band. The object is saved as XMLIndustrialML plus the date.
    ''' </summary>
    Private Sub CreaConsumidoresIndustriales()
        Try
            Dim Info As New IxveVex.BOEXML.Informacion
            ' Every report reads this same table. Which columns are used, and which band group
            ' they go into, is what sets the six methods apart.
            Dim sql As String = "Select * from TmpBOE6062011_1"
            Dim da As New SqlDataAdapter(sql, db)
            Dim cb As New SqlCommandBuilder(da)
            Dim dt As New DataTable
            da.Fill(dt)
            Dim sql1 As String = "Select * from Empresa"
            Dim da1 As New SqlDataAdapter(sql1, db)
            Dim cb1 As New SqlCommandBuilder(da1)
            Dim dt1 As New DataTable
            da1.Fill(dt1)

            Dim dr1 As DataRow
            ' Only the first Empresa row is used; the table must hold at least one row for the
            ' rest of the method to run.
            dr1 = dt1(0)

            Info.EMPRESA.PAIS = "ES"
            Info.EMPRESA.RAZON_SOCIAL = dr1.Item("NombreEmpresa")
            Info.EMPRESA.CIF = dr1.Item("NIF")
            ' The oficio code is normalised to an R2- prefix with at least four digits. Every R1-
            ' and R2- anywhere in it is removed, then zeros are padded on the left. For example,
            ' R1-7 becomes 7, then 0007, then R2-0007. PadLeft never shortens, so 12345 gives
            ' R2-12345.
            Dim oficio As String = dr1.Item("oficio").ToString
            oficio = oficio.Replace("R1-", "")
            oficio = oficio.Replace("R2-", "")
            Info.EMPRESA.VAT = "R2-" & oficio.PadLeft(4, "0")
            Info.EMPRESA.DOMICILIO = dr1.Item("domicilio")
            Info.EMPRESA.DIRECCION = dr1.Item("domicilio")
            Info.EMPRESA.CODIGO_POSTAL = dr1.Item("CodPostal")
            Info.EMPRESA.PROVINCIA = dr1.Item("ciudad")
            Info.EMPRESA.MUNICIPIO = dr1.Item("ciudad")
            Info.EMPRESA.TELEFONO = dr1.Item("tel")
            Info.EMPRESA.FAX = dr1.Item("fax")
            Info.EMPRESA.MOVIL = dr1.Item("tel2")
            Info.EMPRESA.E_MAIL = dr1.Item("email")

            ' One pass per table row. Each assignment overwrites, so if two rows name the same
            ' band, the later row's values are the ones serialized.
            For Each dr As DataRow In dt.Rows
                Dim banda As String = dr("Banda")

                ' Declared As Object, so each property set on it below is late-bound and resolved
                ' at run time against the band object chosen. A name that band's type lacks raises
                ' an exception, which the Catch reports, and no file is written.
                Dim bandaml As Object
                ' The Banda text must match one of these literals exactly, including the spaces
                ' around the dash. Any other text falls to Banda_IA, so an unrecognised row
                ' overwrites band IA's values.
                Select Case banda
                    Case "Banda - IA"
                        bandaml = Info.BANDASML.Banda_IA
                    Case "Banda - IB"
                        bandaml = Info.BANDASML.Banda_IB
                    Case "Banda - IC"
                        bandaml = Info.BANDASML.Banda_IC
                    Case "Banda - ID"
                        bandaml = Info.BANDASML.Banda_ID
                    Case "Banda - IE"
                        bandaml = Info.BANDASML.Banda_IE
                    Case "Banda - IF"
                        bandaml = Info.BANDASML.Banda_IF
                    Case "Banda - IG"
                        bandaml = Info.BANDASML.Banda_IG
                    Case Else
                        bandaml = Info.BANDASML.Banda_IA
                End Select

                ' The cell is passed as it stands, without ToString, so the band property's own
                ' type governs the conversion.
                bandaml.NCLIENTES = dr("Clientes")

                ' Each numeric column follows the same two steps. If the cell is not blank, it is
                ' parsed and replaced in the row by its value rounded with RoundSys to 4 places.
                ' The band property then receives the cell's text. A DBNull cell gives an empty
                ' string from ToString, so it skips parsing and the band gets an empty string.
                ' Double.Parse reads the text in the current culture.
                If dr("EnergiaML").ToString <> "" Then
                    dr("EnergiaML") = RoundSys(Double.Parse(dr("EnergiaML")), 4)
                End If
                ' The rounded value was stored back into the row, so this ToString and any later
                ' read of the same column see the rounded figure, not the table's original.
                bandaml.ENERGIAML = dr("EnergiaML").ToString

                If dr("PotenciaAcceso").ToString <> "" Then
                    dr("PotenciaAcceso") = RoundSys(Double.Parse(dr("PotenciaAcceso")), 4)
                End If
                bandaml.POTENCIAF = dr("PotenciaAcceso").ToString

                If dr("TarifaAcceso").ToString <> "" Then
                    dr("TarifaAcceso") = RoundSys(Double.Parse(dr("TarifaAcceso")), 4)
                End If
                bandaml.FTARIFA_SIN_IMPUESTOS = dr("TarifaAcceso").ToString

                If dr("Tarifa2Acceso").ToString <> "" Then
                    dr("Tarifa2Acceso") = RoundSys(Double.Parse(dr("Tarifa2Acceso")), 4)
                End If
                bandaml.FTARIFA_SIN_IVA = dr("Tarifa2Acceso").ToString

                If dr("EnergiaSinImpuestosML").ToString <> "" Then
                    dr("EnergiaSinImpuestosML") = RoundSys(Double.Parse(dr("EnergiaSinImpuestosML")), 4)
                End If
                bandaml.FENERGIA_ML_SIN_IMPUESTOS = dr("EnergiaSinImpuestosML").ToString

                If dr("TotalAcceso").ToString <> "" Then
                    dr("TotalAcceso") = RoundSys(Double.Parse(dr("TotalAcceso")), 4)
                End If
                bandaml.FTARIFA_CON_IMPUESTOS = dr("TotalAcceso").ToString

                If dr("FacturacionSinIVAML").ToString <> "" Then
                    dr("FacturacionSinIVAML") = RoundSys(Double.Parse(dr("FacturacionSinIVAML")), 4)
                End If
                bandaml.FENERGIA_ML_SIN_IVA = dr("FacturacionSinIVAML").ToString

                If dr("FacturacionCONIVAML").ToString <> "" Then
                    dr("FacturacionCONIVAML") = RoundSys(Double.Parse(dr("FacturacionCONIVAML")), 4)
                End If
                bandaml.FENERGIA_ML_CON_IMPUESTOS = dr("FacturacionCONIVAML").ToString

                If dr("TotalSinImpuestosML").ToString <> "" Then
                    dr("TotalSinImpuestosML") = RoundSys(Double.Parse(dr("TotalSinImpuestosML")), 4)
                End If
                bandaml.F_SIN_IMPUESTOS = dr("TotalSinImpuestosML").ToString

                If dr("TotalConImpuestosML").ToString <> "" Then
                    dr("TotalConImpuestosML") = RoundSys(Double.Parse(dr("TotalConImpuestosML")), 4)
                End If
                bandaml.F_CON_IMPUESTOS = dr("TotalConImpuestosML").ToString

                If dr("AlquilerML").ToString <> "" Then
                    dr("AlquilerML") = RoundSys(Double.Parse(dr("AlquilerML")), 4)
                End If
                ' Rental goes through the same round-and-copy steps as the other amounts; it is
                ' not divided by energy in this report.
                bandaml.F_ALQUILER = dr("AlquilerML").ToString

                ' Tension limits are copied raw, with no rounding and no ToString, unlike the
                ' amounts around them.
                bandaml.TENSIONMAX = dr("TensionMax")
                bandaml.TENSIONMIN = dr("TensionMin")

                If dr("PreciokWhSinImpuestos").ToString <> "" Then
                    dr("PreciokWhSinImpuestos") = RoundSys(Double.Parse(dr("PreciokWhSinImpuestos")), 4)
                End If
                ' The per-kWh prices here are taken from the table's own Precio columns as stored
                ' and only rounded. Nothing is divided by energy in this report.
                bandaml.P_TOTAL_SIN_IMPUESTOS = dr("PreciokWhSinImpuestos").ToString

                If dr("TotalSinIVAML").ToString <> "" Then
                    dr("TotalSinIVAML") = RoundSys(Double.Parse(dr("TotalSinIVAML")), 4)
                End If
                bandaml.F_SIN_IVA = dr("TotalSinIVAML").ToString

                If dr("PreciokWhSinIva").ToString <> "" Then
                    dr("PreciokWhSinIva") = RoundSys(Double.Parse(dr("PreciokWhSinIva")), 4)
                End If
                bandaml.P_SIN_IVA = dr("PreciokWhSinIva").ToString

                If dr("PreciokWhConImpuestos").ToString <> "" Then
                    dr("PreciokWhConImpuestos") = RoundSys(Double.Parse(dr("PreciokWhConImpuestos")), 4)
                End If
                bandaml.P_CON_IMPUESTOS = dr("PreciokWhConImpuestos").ToString

            Next

            ' NOTIFICACION repeats EMPRESA's address and contact data from the same Empresa row.
            ' domicilio fills both DOMICILIO and DIRECCION, and ciudad fills both PROVINCIA and
            ' MUNICIPIO.
            Info.NOTIFICACION.PAIS = "ES"
            Info.NOTIFICACION.DOMICILIO = dr1.Item("domicilio")
            Info.NOTIFICACION.DIRECCION = dr1.Item("domicilio")
            Info.NOTIFICACION.CODIGO_POSTAL = dr1.Item("CodPostal")
            Info.NOTIFICACION.PROVINCIA = dr1.Item("ciudad")
            Info.NOTIFICACION.MUNICIPIO = dr1.Item("ciudad")
            Info.NOTIFICACION.TELEFONO = dr1.Item("tel")
            Info.NOTIFICACION.FAX = dr1.Item("fax")
            Info.NOTIFICACION.MOVIL = dr1.Item("tel2")
            Info.NOTIFICACION.E_MAIL = dr1.Item("email")

            ' The name carries the current day in dd-MM-yyyy form. StreamWriter(path) replaces an
            ' existing file, so a second run on the same day overwrites the earlier report.
            Dim archivoXml As String = AppPath(True) & "ITC606\XMLIndustrialML_" & Format(Now, "dd-MM-yyyy") & ".xml"
            Dim fileS As New StreamWriter(archivoXml)
            ' The serializer is built from Info's runtime type, so the XML layout follows that
            ' class's public members, including every band, whether or not a row filled it.
            Dim serializer As New XmlSerializer(Info.GetType)
            serializer.Serialize(fileS, Info)
            fileS.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the domestic report (option 2): an InformacionD whose BANDASML group holds bands DA,
    ''' DB, DC, DD1, DD2 and DE. The columns and steps match the industrial report, except that
    ''' client count and tension limits are converted with ToString. The file is named
    ''' XMLDomesticoML plus the date.
    ''' </summary>
    Private Sub CreaConsumidoresDomesticosML()
        Try
            Dim Info As New IxveVex.BOEXML.InformacionD
            Dim sql As String = "Select * from TmpBOE6062011_1"
            Dim da As New SqlDataAdapter(sql, db)
            Dim cb As New SqlCommandBuilder(da)
            Dim dt As New DataTable
            da.Fill(dt)
            Dim sql1 As String = "Select * from Empresa"
            Dim da1 As New SqlDataAdapter(sql1, db)
            Dim cb1 As New SqlCommandBuilder(da1)
            Dim dt1 As New DataTable
            da1.Fill(dt1)

            Dim dr1 As DataRow
            dr1 = dt1(0)

            Info.EMPRESA.PAIS = "ES"
            Info.EMPRESA.RAZON_SOCIAL = dr1.Item("NombreEmpresa")
            Info.EMPRESA.CIF = dr1.Item("NIF")
            Dim oficio As String = dr1.Item("oficio").ToString
            oficio = oficio.Replace("R1-", "")
            oficio = oficio.Replace("R2-", "")
            Info.EMPRESA.VAT = "R2-" & oficio.PadLeft(4, "0")
            Info.EMPRESA.DOMICILIO = dr1.Item("domicilio")
            Info.EMPRESA.DIRECCION = dr1.Item("domicilio")
            Info.EMPRESA.CODIGO_POSTAL = dr1.Item("CodPostal")
            Info.EMPRESA.PROVINCIA = dr1.Item("ciudad")
            Info.EMPRESA.MUNICIPIO = dr1.Item("ciudad")
            Info.EMPRESA.TELEFONO = dr1.Item("tel")
            Info.EMPRESA.FAX = dr1.Item("fax")
            Info.EMPRESA.MOVIL = dr1.Item("tel2")
            Info.EMPRESA.E_MAIL = dr1.Item("email")

            For Each dr As DataRow In dt.Rows
                Dim banda As String = dr("Banda")

                ' Late-bound like in the industrial report, but the candidate objects here are the
                ' six domestic bands.
                Dim bandaml As Object
                ' Unmatched or blank Banda text falls back to Banda_DA and overwrites its values.
                Select Case banda
                    Case "Banda - DA"
                        bandaml = Info.BANDASML.Banda_DA
                    Case "Banda - DB"
                        bandaml = Info.BANDASML.Banda_DB
                    Case "Banda - DC"
                        bandaml = Info.BANDASML.Banda_DC
                    Case "Banda - DD1"
                        bandaml = Info.BANDASML.Banda_DD1
                    Case "Banda - DD2"
                        bandaml = Info.BANDASML.Banda_DD2
                    Case "Banda - DE"
                        bandaml = Info.BANDASML.Banda_DE
                    Case Else
                        bandaml = Info.BANDASML.Banda_DA
                End Select

                ' Here the client count is converted to text before assignment, unlike in the
                ' industrial report.
                bandaml.NCLIENTES = dr("Clientes").ToString

                ' The same round-in-place step is used, so each band receives the rounded text, or
                ' an empty string for a blank cell.
                If dr("EnergiaML").ToString <> "" Then
                    dr("EnergiaML") = RoundSys(Double.Parse(dr("EnergiaML")), 4)
                End If
                bandaml.ENERGIAML = dr("EnergiaML").ToString

                If dr("PotenciaAcceso").ToString <> "" Then
                    dr("PotenciaAcceso") = RoundSys(Double.Parse(dr("PotenciaAcceso")), 4)
                End If
                bandaml.POTENCIAF = dr("PotenciaAcceso").ToString

                If dr("TarifaAcceso").ToString <> "" Then
                    dr("TarifaAcceso") = RoundSys(Double.Parse(dr("TarifaAcceso")), 4)
                End If
                bandaml.FTARIFA_SIN_IMPUESTOS = dr("TarifaAcceso").ToString

                If dr("Tarifa2Acceso").ToString <> "" Then
                    dr("Tarifa2Acceso") = RoundSys(Double.Parse(dr("Tarifa2Acceso")), 4)
                End If
                bandaml.FTARIFA_SIN_IVA = dr("Tarifa2Acceso").ToString

                If dr("TotalAcceso").ToString <> "" Then
                    dr("TotalAcceso") = RoundSys(Double.Parse(dr("TotalAcceso")), 4)
                End If
                bandaml.FTARIFA_CON_IMPUESTOS = dr("TotalAcceso").ToString

                If dr("EnergiaSinImpuestosML").ToString <> "" Then
                    dr("EnergiaSinImpuestosML") = RoundSys(Double.Parse(dr("EnergiaSinImpuestosML")), 4)
                End If
                bandaml.FENERGIA_ML_SIN_IMPUESTOS = dr("EnergiaSinImpuestosML").ToString

                If dr("FacturacionSinIVAML").ToString <> "" Then
                    dr("FacturacionSinIVAML") = RoundSys(Double.Parse(dr("FacturacionSinIVAML")), 4)
                End If
                bandaml.FENERGIA_ML_SIN_IVA = dr("FacturacionSinIVAML").ToString

                If dr("FacturacionCONIVAML").ToString <> "" Then
                    dr("FacturacionCONIVAML") = RoundSys(Double.Parse(dr("FacturacionCONIVAML")), 4)
                End If
                bandaml.FENERGIA_ML_CON_IMPUESTOS = dr("FacturacionCONIVAML").ToString

                If dr("TotalSinImpuestosML").ToString <> "" Then
                    dr("TotalSinImpuestosML") = RoundSys(Double.Parse(dr("TotalSinImpuestosML")), 4)
                End If
                bandaml.F_SIN_IMPUESTOS = dr("TotalSinImpuestosML").ToString

                If dr("TotalSinIVAML").ToString <> "" Then
                    dr("TotalSinIVAML") = RoundSys(Double.Parse(dr("TotalSinIVAML")), 4)
                End If
                bandaml.F_SIN_IVA = dr("TotalSinIVAML").ToString

                If dr("TotalConImpuestosML").ToString <> "" Then
                    dr("TotalConImpuestosML") = RoundSys(Double.Parse(dr("TotalConImpuestosML")), 4)
                End If
                bandaml.F_CON_IMPUESTOS = dr("TotalConImpuestosML").ToString

                If dr("AlquilerML").ToString <> "" Then
                    dr("AlquilerML") = RoundSys(Double.Parse(dr("AlquilerML")), 4)
                End If
                bandaml.F_ALQUILER = dr("AlquilerML").ToString

                ' ToString turns a DBNull tension cell into an empty string instead of passing
                ' DBNull to the property.
                bandaml.TENSIONMAX = dr("TensionMax").ToString
                bandaml.TENSIONMIN = dr("TensionMin").ToString

                If dr("PreciokWhSinImpuestos").ToString <> "" Then
                    dr("PreciokWhSinImpuestos") = RoundSys(Double.Parse(dr("PreciokWhSinImpuestos")), 4)
                End If
                bandaml.P_TOTAL_SIN_IMPUESTOS = dr("PreciokWhSinImpuestos").ToString

                If dr("PreciokWhSinIva").ToString <> "" Then
                    dr("PreciokWhSinIva") = RoundSys(Double.Parse(dr("PreciokWhSinIva")), 4)
                End If
                bandaml.P_SIN_IVA = dr("PreciokWhSinIva").ToString

                If dr("PreciokWhConImpuestos").ToString <> "" Then
                    dr("PreciokWhConImpuestos") = RoundSys(Double.Parse(dr("PreciokWhConImpuestos")), 4)
                End If
                bandaml.P_CON_IMPUESTOS = dr("PreciokWhConImpuestos").ToString

            Next

            Info.NOTIFICACION.PAIS = "ES"
            Info.NOTIFICACION.DOMICILIO = dr1.Item("domicilio")
            Info.NOTIFICACION.DIRECCION = dr1.Item("domicilio")
            Info.NOTIFICACION.CODIGO_POSTAL = dr1.Item("CodPostal")
            Info.NOTIFICACION.PROVINCIA = dr1.Item("ciudad")
            Info.NOTIFICACION.MUNICIPIO = dr1.Item("ciudad")
            Info.NOTIFICACION.TELEFONO = dr1.Item("tel")
            Info.NOTIFICACION.FAX = dr1.Item("fax")
            Info.NOTIFICACION.MOVIL = dr1.Item("tel2")
            Info.NOTIFICACION.E_MAIL = dr1.Item("email")
            ' Output goes to XMLDomesticoML plus the day, so it never collides with the industrial
            ' report's file but replaces its own from earlier that day.
            Dim archivoXml As String = AppPath(True) & "ITC606\XMLDomesticoML_" & Format(Now, "dd-MM-yyyy") & ".xml"
            Dim fileS As New StreamWriter(archivoXml)
            Dim serializer As New XmlSerializer(Info.GetType)
            serializer.Serialize(fileS, Info)
            fileS.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the regulated-tariff domestic report (option 3) into InformacionT's
    ''' BANDASDOMESTICOTUR group. Compared with the domestic report, energy goes to ENERGIA_TARIFA
    ''' and power comes from PotenciaFacturar. The three invoicing totals fill the FTARIFA fields,
    ''' rental is split into an IVA part and a base part, and three prices per 1000 energy units are
    ''' derived.
    ''' </summary>
    Private Sub CreaConsumidoresDomesticosTUR()
        Try
            Dim Info As New IxveVex.BOEXML.InformacionT
            Dim sql As String = "Select * from TmpBOE6062011_1"
            Dim da As New SqlDataAdapter(sql, db)
            Dim cb As New SqlCommandBuilder(da)
            Dim dt As New DataTable
            da.Fill(dt)
            Dim sql1 As String = "Select * from Empresa"
            Dim da1 As New SqlDataAdapter(sql1, db)
            Dim cb1 As New SqlCommandBuilder(da1)
            Dim dt1 As New DataTable
            da1.Fill(dt1)

            Dim dr1 As DataRow
            dr1 = dt1(0)

            Info.EMPRESA.PAIS = "ES"
            Info.EMPRESA.RAZON_SOCIAL = dr1.Item("NombreEmpresa")
            Info.EMPRESA.CIF = dr1.Item("NIF")
            Dim oficio As String = dr1.Item("oficio").ToString
            oficio = oficio.Replace("R1-", "")
            oficio = oficio.Replace("R2-", "")
            Info.EMPRESA.VAT = "R2-" & oficio.PadLeft(4, "0")
            Info.EMPRESA.DOMICILIO = dr1.Item("domicilio")
            Info.EMPRESA.DIRECCION = dr1.Item("domicilio")
            Info.EMPRESA.CODIGO_POSTAL = dr1.Item("CodPostal")
            Info.EMPRESA.PROVINCIA = dr1.Item("ciudad")
            Info.EMPRESA.MUNICIPIO = dr1.Item("ciudad")
            Info.EMPRESA.TELEFONO = dr1.Item("tel")
            Info.EMPRESA.FAX = dr1.Item("fax")
            Info.EMPRESA.MOVIL = dr1.Item("tel2")
            Info.EMPRESA.E_MAIL = dr1.Item("email")


            For Each dr As DataRow In dt.Rows
                Dim banda As String = dr("Banda")

                Dim bandaml As Object
                Select Case banda
                    Case "Banda - DA"
                        bandaml = Info.BANDASDOMESTICOTUR.Banda_DA
                    Case "Banda - DB"
                        bandaml = Info.BANDASDOMESTICOTUR.Banda_DB
                    Case "Banda - DC"
                        bandaml = Info.BANDASDOMESTICOTUR.Banda_DC
                    Case "Banda - DD1"
                        bandaml = Info.BANDASDOMESTICOTUR.Banda_DD1
                    Case "Banda - DD2"
                        bandaml = Info.BANDASDOMESTICOTUR.Banda_DD2
                    Case "Banda - DE"
                        bandaml = Info.BANDASDOMESTICOTUR.Banda_DE
                    Case Else
                        bandaml = Info.BANDASDOMESTICOTUR.Banda_DA
                End Select
                ' The client count is passed raw here, as in the industrial report.
                bandaml.NCLIENTES = dr("Clientes")

                If dr("EnergiaML").ToString <> "" Then
                    dr("EnergiaML") = RoundSys(Double.Parse(dr("EnergiaML")), 4)
                End If
                ' The energy cell is rounded first. The later division by EnergiaML therefore uses
                ' this rounded value, and so does the zero check.
                bandaml.ENERGIA_TARIFA = dr("EnergiaML").ToString

                If dr("PotenciaFacturar").ToString <> "" Then
                    dr("PotenciaFacturar") = RoundSys(Double.Parse(dr("PotenciaFacturar")), 4)
                End If
                ' Power is read from PotenciaFacturar rather than PotenciaAcceso, the column the
                ' two ML reports use.
                bandaml.POTENCIAF = dr("PotenciaFacturar").ToString

                If dr("EnergiaSinImpuestosML").ToString <> "" Then
                    dr("EnergiaSinImpuestosML") = RoundSys(Double.Parse(dr("EnergiaSinImpuestosML")), 4)
                End If
                ' The energy amount without taxes fills FTARIFA_SIN_IMPUESTOS in this report. The
                ' access-tariff columns used by the ML reports are not read.
                bandaml.FTARIFA_SIN_IMPUESTOS = dr("EnergiaSinImpuestosML").ToString

                If dr("FacturacionSinIVAML").ToString <> "" Then
                    dr("FacturacionSinIVAML") = RoundSys(Double.Parse(dr("FacturacionSinIVAML")), 4)
                End If
                bandaml.FTARIFA_SIN_IVA = dr("FacturacionSinIVAML").ToString

                ' The column is written FacturacionConIVAML here and FacturacionCONIVAML
                ' elsewhere. DataRow lookups by name fall back to a case-insensitive match, so
                ' both refer to the same column when only one exists.
                If dr("FacturacionConIVAML").ToString <> "" Then
                    dr("FacturacionConIVAML") = RoundSys(Double.Parse(dr("FacturacionConIVAML")), 4)
                End If
                bandaml.FTARIFA_CON_IMPUESTOS = dr("FacturacionConIVAML").ToString

                If dr("AlquilerML").ToString <> "" Then
                    dr("AlquilerML") = RoundSys(Double.Parse(dr("AlquilerML")), 4)
                End If
                ' This is AlquilerML times the iva percentage taken from the Empresa row. For
                ' example, a rental of 10.5 with iva 21 gives about 2.205 before RoundSys. The
                ' rental cell must already be rounded in the row, because this line reads it back.
                bandaml.FALQUILER_EQUIPOS_CON_IVA = RoundSys(CDbl(dr("AlquilerML") * (dr1.Item("iva") / 100)), 4).ToString

                If dr("AlquilerML").ToString <> "" Then
                    dr("AlquilerML") = RoundSys(Double.Parse(dr("AlquilerML")), 4)
                End If
                ' This receives the rounded rental cell itself rather than its text, so the
                ' property's type decides how it is stored.
                bandaml.FALQUILER_EQUIPOS_SIN_IMPUESTOS = dr("AlquilerML")

                ' Tension limits are copied raw. The property names carry an underscore here,
                ' unlike TENSIONMAX and TENSIONMIN in the ML reports.
                bandaml.TENSION_MAX = dr("TensionMax")
                bandaml.TENSION_MIN = dr("TensionMin")

                If dr("EnergiaSinImpuestosML").ToString <> "" Then
                    dr("EnergiaSinImpuestosML") = RoundSys(Double.Parse(dr("EnergiaSinImpuestosML")), 4)
                End If
                ' This is the price per 1000 units of EnergiaML. Example: 1234.5678 / 2500 × 1000
                ' = 493.82712, which is then passed through RoundSys(…, 4). A row with no energy,
                ' or zero energy, has no per-unit figures, so they are left unset.
                If dr("EnergiaML").ToString = "" OrElse CDbl(dr("EnergiaML")) = 0 Then Continue For
                bandaml.TARIFA_SIN_IMPUESTOS = RoundSys(CDbl((dr("EnergiaSinImpuestosML") / dr("EnergiaML")) * 1000), 4).ToString

                If dr("FacturacionSinIVAML").ToString <> "" Then
                    dr("FacturacionSinIVAML") = RoundSys(Double.Parse(dr("FacturacionSinIVAML")), 4)
                End If
                ' The price per 1000 energy units, invoiced without IVA. For example, 1500 over an
                ' energy of 2500 gives 1500 / 2500 × 1000 = 600. Both operands are the rounded
                ' cells.
                bandaml.TARIFA_SIN_IVA = RoundSys(CDbl((dr("FacturacionSinIVAML") / dr("EnergiaML")) * 1000), 4).ToString

                If dr("FacturacionConIVAML").ToString <> "" Then
                    dr("FacturacionConIVAML") = RoundSys(Double.Parse(dr("FacturacionConIVAML")), 4)
                End If
                ' Same calculation for the amount with IVA. For example, 1815 over 2500 gives 726.
                bandaml.TARIFA_CON_IMPUESTOS = RoundSys(CDbl((dr("FacturacionConIVAML") / dr("EnergiaML")) * 1000), 4).ToString

            Next

            ' Contact data is written after the loop, so it is filled even when every row took the
            ' Continue For above.
            Info.NOTIFICACION.PAIS = "ES"
            Info.NOTIFICACION.DOMICILIO = dr1.Item("domicilio")
            Info.NOTIFICACION.DIRECCION = dr1.Item("domicilio")
            Info.NOTIFICACION.CODIGO_POSTAL = dr1.Item("CodPostal")
            Info.NOTIFICACION.PROVINCIA = dr1.Item("ciudad")
            Info.NOTIFICACION.MUNICIPIO = dr1.Item("ciudad")
            Info.NOTIFICACION.TELEFONO = dr1.Item("tel")
            Info.NOTIFICACION.FAX = dr1.Item("fax")
            Info.NOTIFICACION.MOVIL = dr1.Item("tel2")
            Info.NOTIFICACION.E_MAIL = dr1.Item("email")

            ' The file is named XMLDomesticoTUR plus the day, and a same-day rerun overwrites it.
            Dim archivoXml As String = AppPath(True) & "ITC606\XMLDomesticoTUR_" & Format(Now, "dd-MM-yyyy") & ".xml"
            Dim fileS As New StreamWriter(archivoXml)
            Dim serializer As New XmlSerializer(Info.GetType)
            serializer.Serialize(fileS, Info)
            fileS.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the STUR domestic report (option 4) into InformacionST's BANDASDOMESTICOSTUR group.
    ''' It follows the TUR report step for step, with two differences: power goes to POTENCIAC
    ''' instead of POTENCIAF, and the output name is XMLDomesticoSTUR.
    ''' </summary>
    Private Sub CreaConsumidoresDomesticosSTUR()
        Try
            Dim Info As New IxveVex.BOEXML.InformacionST
            Dim sql As String = "Select * from TmpBOE6062011_1"
            Dim da As New SqlDataAdapter(sql, db)
            Dim cb As New SqlCommandBuilder(da)
            Dim dt As New DataTable
            da.Fill(dt)
            Dim sql1 As String = "Select * from Empresa"
            Dim da1 As New SqlDataAdapter(sql1, db)
            Dim cb1 As New SqlCommandBuilder(da1)
            Dim dt1 As New DataTable
            da1.Fill(dt1)

            Dim dr1 As DataRow
            dr1 = dt1(0)

            Info.EMPRESA.PAIS = "ES"
            Info.EMPRESA.RAZON_SOCIAL = dr1.Item("NombreEmpresa")
            Info.EMPRESA.CIF = dr1.Item("NIF")
            Dim oficio As String = dr1.Item("oficio").ToString
            oficio = oficio.Replace("R1-", "")
            oficio = oficio.Replace("R2-", "")
            Info.EMPRESA.VAT = "R2-" & oficio.PadLeft(4, "0")
            Info.EMPRESA.DOMICILIO = dr1.Item("domicilio")
            Info.EMPRESA.DIRECCION = dr1.Item("domicilio")
            Info.EMPRESA.CODIGO_POSTAL = dr1.Item("CodPostal")
            Info.EMPRESA.PROVINCIA = dr1.Item("ciudad")
            Info.EMPRESA.MUNICIPIO = dr1.Item("ciudad")
            Info.EMPRESA.TELEFONO = dr1.Item("tel")
            Info.EMPRESA.FAX = dr1.Item("fax")
            Info.EMPRESA.MOVIL = dr1.Item("tel2")
            Info.EMPRESA.E_MAIL = dr1.Item("email")


            For Each dr As DataRow In dt.Rows
                Dim banda As String = dr("Banda")

                Dim bandaml As Object
                Select Case banda
                    Case "Banda - DA"
                        bandaml = Info.BANDASDOMESTICOSTUR.Banda_DA
                    Case "Banda - DB"
                        bandaml = Info.BANDASDOMESTICOSTUR.Banda_DB
                    Case "Banda - DC"
                        bandaml = Info.BANDASDOMESTICOSTUR.Banda_DC
                    Case "Banda - DD1"
                        bandaml = Info.BANDASDOMESTICOSTUR.Banda_DD1
                    Case "Banda - DD2"
                        bandaml = Info.BANDASDOMESTICOSTUR.Banda_DD2
                    Case "Banda - DE"
                        bandaml = Info.BANDASDOMESTICOSTUR.Banda_DE
                    Case Else
                        bandaml = Info.BANDASDOMESTICOSTUR.Banda_DA
                End Select
                ' The client count is passed raw, so it is converted by the band property's type.
                bandaml.NCLIENTES = dr("Clientes")

                If dr("EnergiaML").ToString <> "" Then
                    dr("EnergiaML") = RoundSys(Double.Parse(dr("EnergiaML")), 4)
                End If
                bandaml.ENERGIA_TARIFA = dr("EnergiaML").ToString

                If dr("PotenciaFacturar").ToString <> "" Then
                    dr("PotenciaFacturar") = RoundSys(Double.Parse(dr("PotenciaFacturar")), 4)
                End If
                ' PotenciaFacturar fills POTENCIAC in this report, where the TUR report fills
                ' POTENCIAF.
                bandaml.POTENCIAC = dr("PotenciaFacturar").ToString

                If dr("EnergiaSinImpuestosML").ToString <> "" Then
                    dr("EnergiaSinImpuestosML") = RoundSys(Double.Parse(dr("EnergiaSinImpuestosML")), 4)
                End If
                bandaml.FTARIFA_SIN_IMPUESTOS = dr("EnergiaSinImpuestosML").ToString

                If dr("FacturacionSinIVAML").ToString <> "" Then
                    dr("FacturacionSinIVAML") = RoundSys(Double.Parse(dr("FacturacionSinIVAML")), 4)
                End If
                bandaml.FTARIFA_SIN_IVA = dr("FacturacionSinIVAML").ToString

                If dr("FacturacionConIVAML").ToString <> "" Then
                    dr("FacturacionConIVAML") = RoundSys(Double.Parse(dr("FacturacionConIVAML")), 4)
                End If
                bandaml.FTARIFA_CON_IMPUESTOS = dr("FacturacionConIVAML").ToString


                If dr("AlquilerML").ToString <> "" Then
                    dr("AlquilerML") = RoundSys(Double.Parse(dr("AlquilerML")), 4)
                End If
                ' The IVA portion of rental uses the Empresa iva percentage: rental times iva /
                ' 100. For example, 10.5 with 21 gives about 2.205.
                bandaml.FALQUILER_EQUIPOS_CON_IVA = RoundSys(CDbl(dr("AlquilerML") * (dr1.Item("iva") / 100)), 4).ToString

                If dr("AlquilerML").ToString <> "" Then
                    dr("AlquilerML") = RoundSys(Double.Parse(dr("AlquilerML")), 4)
                End If
                bandaml.FALQUILER_EQUIPOS_SIN_IMPUESTOS = dr("AlquilerML").ToString


                ' Copied raw into the underscored tension properties, as in the TUR report.
                bandaml.TENSION_MAX = dr("TensionMax")
                bandaml.TENSION_MIN = dr("TensionMin")

                ' OrElse stops before CDbl when the cell is blank, because CDbl cannot convert a
                ' DBNull cell. Rows with zero or no energy skip the three per-1000 prices. The
                ' check sits before EnergiaSinImpuestosML is rounded again, but skipped rows are
                ' not read afterwards, so the order does not change the output.
                If dr("EnergiaML").ToString = "" OrElse CDbl(dr("EnergiaML")) = 0 Then Continue For
                If dr("EnergiaSinImpuestosML").ToString <> "" Then
                    dr("EnergiaSinImpuestosML") = RoundSys(Double.Parse(dr("EnergiaSinImpuestosML")), 4)
                End If
                ' For example, 600 over an energy of 1500 gives 600 / 1500 × 1000 = 400, which is
                ' then rounded.
                bandaml.TARIFA_SIN_IMPUESTOS = RoundSys(CDbl((dr("EnergiaSinImpuestosML") / dr("EnergiaML")) * 1000), 4).ToString

                If dr("FacturacionSinIVAML").ToString <> "" Then
                    dr("FacturacionSinIVAML") = RoundSys(Double.Parse(dr("FacturacionSinIVAML")), 4)
                End If
                ' Both figures are the rounded cells. For example, 750 over 1500 gives 500.
                bandaml.TARIFA_SIN_IVA = RoundSys(CDbl((dr("FacturacionSinIVAML") / dr("EnergiaML")) * 1000), 4).ToString

                If dr("FacturacionConIVAML").ToString <> "" Then
                    dr("FacturacionConIVAML") = RoundSys(Double.Parse(dr("FacturacionConIVAML")), 4)
                End If
                ' This is the same ratio with IVA included. For example, 900 over 1500 gives 600.
                bandaml.TARIFA_CON_IMPUESTOS = RoundSys(CDbl((dr("FacturacionConIVAML") / dr("EnergiaML")) * 1000), 4).ToString

            Next

            Info.NOTIFICACION.PAIS = "ES"
            Info.NOTIFICACION.DOMICILIO = dr1.Item("domicilio")
            Info.NOTIFICACION.DIRECCION = dr1.Item("domicilio")
            Info.NOTIFICACION.CODIGO_POSTAL = dr1.Item("CodPostal")
            Info.NOTIFICACION.PROVINCIA = dr1.Item("ciudad")
            Info.NOTIFICACION.MUNICIPIO = dr1.Item("ciudad")
            Info.NOTIFICACION.TELEFONO = dr1.Item("tel")
            Info.NOTIFICACION.FAX = dr1.Item("fax")
            Info.NOTIFICACION.MOVIL = dr1.Item("tel2")
            Info.NOTIFICACION.E_MAIL = dr1.Item("email")

            ' The file is named XMLDomesticoSTUR plus the day, and it replaces any file of that
            ' name.
            Dim archivoXml As String = AppPath(True) & "ITC606\XMLDomesticoSTUR_" & Format(Now, "dd-MM-yyyy") & ".xml"
            Dim fileS As New StreamWriter(archivoXml)
            Dim serializer As New XmlSerializer(Info.GetType)
            serializer.Serialize(fileS, Info)
            fileS.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the annual industrial report (option 6) into InformacionIndustrialA's
    ''' BANDASINDUSTRIALANUAL group, for bands IA to IG. It sets no client count, power or tension.
    ''' Instead it records energy scaled by 1000 and five cost figures, each divided by that scaled
    ''' energy. The output is named XMLIndustrialAnual plus the date.
    ''' </summary>
    Private Sub CreaConsumidoresIndustrialesAnual()
        Try
            Dim Info As New IxveVex.BOEXML.InformacionIndustrialA
            Dim sql As String = "Select * from TmpBOE6062011_1"
            Dim da As New SqlDataAdapter(sql, db)
            Dim cb As New SqlCommandBuilder(da)
            Dim dt As New DataTable
            da.Fill(dt)
            Dim sql1 As String = "Select * from Empresa"
            Dim da1 As New SqlDataAdapter(sql1, db)
            Dim cb1 As New SqlCommandBuilder(da1)
            Dim dt1 As New DataTable
            da1.Fill(dt1)

            Dim dr1 As DataRow
            dr1 = dt1(0)

            Info.EMPRESA.PAIS = "ES"
            Info.EMPRESA.RAZON_SOCIAL = dr1.Item("NombreEmpresa")
            Info.EMPRESA.CIF = dr1.Item("NIF")
            Dim oficio As String = dr1.Item("oficio").ToString
            oficio = oficio.Replace("R1-", "")
            oficio = oficio.Replace("R2-", "")
            Info.EMPRESA.VAT = "R2-" & oficio.PadLeft(4, "0")
            Info.EMPRESA.DOMICILIO = dr1.Item("domicilio")
            Info.EMPRESA.DIRECCION = dr1.Item("domicilio")
            Info.EMPRESA.CODIGO_POSTAL = dr1.Item("CodPostal")
            Info.EMPRESA.PROVINCIA = dr1.Item("ciudad")
            Info.EMPRESA.MUNICIPIO = dr1.Item("ciudad")
            Info.EMPRESA.TELEFONO = dr1.Item("tel")
            Info.EMPRESA.FAX = dr1.Item("fax")
            Info.EMPRESA.MOVIL = dr1.Item("tel2")
            Info.EMPRESA.E_MAIL = dr1.Item("email")

            For Each dr As DataRow In dt.Rows
                Dim banda As String = dr("Banda")

                Dim bandaml As Object
                ' Unmatched Banda text falls to Banda_IA, as in the industrial report.
                Select Case banda
                    Case "Banda - IA"
                        bandaml = Info.BANDASINDUSTRIALANUAL.Banda_IA
                    Case "Banda - IB"
                        bandaml = Info.BANDASINDUSTRIALANUAL.Banda_IB
                    Case "Banda - IC"
                        bandaml = Info.BANDASINDUSTRIALANUAL.Banda_IC
                    Case "Banda - ID"
                        bandaml = Info.BANDASINDUSTRIALANUAL.Banda_ID
                    Case "Banda - IE"
                        bandaml = Info.BANDASINDUSTRIALANUAL.Banda_IE
                    Case "Banda - IF"
                        bandaml = Info.BANDASINDUSTRIALANUAL.Banda_IF
                    Case "Banda - IG"
                        bandaml = Info.BANDASINDUSTRIALANUAL.Banda_IG
                    Case Else
                        bandaml = Info.BANDASINDUSTRIALANUAL.Banda_IA
                End Select

                If dr("EnergiaML").ToString <> "" Then
                    dr("EnergiaML") = RoundSys(Double.Parse(dr("EnergiaML")), 4)
                End If
                ' ENERGIA is EnergiaML scaled by 1000, so 2.5 becomes 2500. Every per-unit field
                ' below divides by this same product, so EnergiaML must be rounded in the row
                ' before any of them reads it. A row with no energy, or zero energy, has no
                ' per-unit figures, so its band keeps the values Info was created with.
                If dr("EnergiaML").ToString = "" Then Continue For
                bandaml.ENERGIA = RoundSys(CDbl(dr("EnergiaML") * 1000), 4).ToString
                ' A zero energy still leaves ENERGIA set to the text of 0 before the row is
                ' skipped.
                If CDbl(dr("EnergiaML")) = 0 Then Continue For

                If dr("TotalSinIVAML").ToString <> "" Then
                    dr("TotalSinIVAML") = RoundSys(Double.Parse(dr("TotalSinIVAML")), 4)
                End If
                ' For example, TotalSinIVAML 1500 with EnergiaML 2.5 gives 1500 / (2.5 × 1000) =
                ' 0.6.
                bandaml.ENERGIA_TOTAL_SIN_IMPUESTOS = RoundSys(CDbl(dr("TotalSinIVAML") / (dr("EnergiaML") * 1000)), 4).ToString

                If dr("EnergiaSinImpuestosML").ToString <> "" Then
                    dr("EnergiaSinImpuestosML") = RoundSys(Double.Parse(dr("EnergiaSinImpuestosML")), 4)
                End If
                ' For example, 1200 over an EnergiaML of 2.5 gives 1200 / 2500 = 0.48.
                bandaml.ENERGIAYSUMINISTRO = RoundSys(CDbl(dr("EnergiaSinImpuestosML") / (dr("EnergiaML") * 1000)), 4).ToString

                If dr("Tarifa2Acceso").ToString <> "" Then
                    dr("Tarifa2Acceso") = RoundSys(Double.Parse(dr("Tarifa2Acceso")), 4)
                End If
                ' The access tariff per unit reads Tarifa2Acceso, not TarifaAcceso. For example,
                ' 300 / 2500 = 0.12.
                bandaml.TARIFA_ACCESO = RoundSys(CDbl(dr("Tarifa2Acceso") / (dr("EnergiaML") * 1000)), 4).ToString

                If dr("AlquilerML").ToString <> "" Then
                    dr("AlquilerML") = RoundSys(Double.Parse(dr("AlquilerML")), 4)
                End If
                ' AlquilerML is rounded here, before the taxes figure below subtracts it. For
                ' example, 50 / 2500 = 0.02.
                bandaml.ALQUILER_EQUIPOS = RoundSys(CDbl(dr("AlquilerML") / (dr("EnergiaML") * 1000)), 4).ToString

                If dr("TotalSinImpuestosML").ToString <> "" Then
                    dr("TotalSinImpuestosML") = RoundSys(Double.Parse(dr("TotalSinImpuestosML")), 4)
                End If
                ' The amount without IVA, less the amount without taxes and the rental, divided by
                ' the scaled energy. For example, (1500 − (1200 + 50)) / 2500 = 0.1. TotalSinIvaML
                ' is found by the same case-insensitive lookup as TotalSinIVAML. All three
                ' operands were rounded earlier in this pass, so this line depends on that order.
                bandaml.IMPUESTOS_NO_RECUPERABLES = RoundSys(CDbl((dr("TotalSinIvaML") - (dr("TotalSinImpuestosML") + dr("AlquilerML"))) / (dr("EnergiaML") * 1000)), 4).ToString

            Next

            ' This block runs after the loop, so company contact data is present even when every
            ' row was skipped for zero energy.
            Info.NOTIFICACION.PAIS = "ES"
            Info.NOTIFICACION.DOMICILIO = dr1.Item("domicilio")
            Info.NOTIFICACION.DIRECCION = dr1.Item("domicilio")
            Info.NOTIFICACION.CODIGO_POSTAL = dr1.Item("CodPostal")
            Info.NOTIFICACION.PROVINCIA = dr1.Item("ciudad")
            Info.NOTIFICACION.MUNICIPIO = dr1.Item("ciudad")
            Info.NOTIFICACION.TELEFONO = dr1.Item("tel")
            Info.NOTIFICACION.FAX = dr1.Item("fax")
            Info.NOTIFICACION.MOVIL = dr1.Item("tel2")
            Info.NOTIFICACION.E_MAIL = dr1.Item("email")

            ' The file is named XMLIndustrialAnual plus the day, and a same-day rerun overwrites
            ' it.
            Dim archivoXml As String = AppPath(True) & "ITC606\XMLIndustrialAnual_" & Format(Now, "dd-MM-yyyy") & ".xml"
            Dim fileS As New StreamWriter(archivoXml)
            Dim serializer As New XmlSerializer(Info.GetType)
            serializer.Serialize(fileS, Info)
            fileS.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the annual domestic report (option 5) into InformacionDomesticoA's
    ''' BANDASDOMESTICOANUAL group. Like the annual industrial report, it divides costs by energy
    ''' times 1000. It also stores the total with taxes as an absolute amount and derives one
    ''' combined taxes-and-IVA figure per unit.
    ''' </summary>
    Private Sub CreaConsumidoresDomesticosAnual()
        Try
            Dim Info As New IxveVex.BOEXML.InformacionDomesticoA
            Dim sql As String = "Select * from TmpBOE6062011_1"
            Dim da As New SqlDataAdapter(sql, db)
            Dim cb As New SqlCommandBuilder(da)
            Dim dt As New DataTable
            da.Fill(dt)
            Dim sql1 As String = "Select * from Empresa"
            Dim da1 As New SqlDataAdapter(sql1, db)
            Dim cb1 As New SqlCommandBuilder(da1)
            Dim dt1 As New DataTable
            da1.Fill(dt1)

            Dim dr1 As DataRow
            dr1 = dt1(0)

            Info.EMPRESA.PAIS = "ES"
            Info.EMPRESA.RAZON_SOCIAL = dr1.Item("NombreEmpresa")
            Info.EMPRESA.CIF = dr1.Item("NIF")
            Dim oficio As String = dr1.Item("oficio").ToString
            oficio = oficio.Replace("R1-", "")
            oficio = oficio.Replace("R2-", "")
            Info.EMPRESA.VAT = "R2-" & oficio.PadLeft(4, "0")
            Info.EMPRESA.DOMICILIO = dr1.Item("domicilio")
            Info.EMPRESA.DIRECCION = dr1.Item("domicilio")
            Info.EMPRESA.CODIGO_POSTAL = dr1.Item("CodPostal")
            Info.EMPRESA.PROVINCIA = dr1.Item("ciudad")
            Info.EMPRESA.MUNICIPIO = dr1.Item("ciudad")
            Info.EMPRESA.TELEFONO = dr1.Item("tel")
            Info.EMPRESA.FAX = dr1.Item("fax")
            Info.EMPRESA.MOVIL = dr1.Item("tel2")
            Info.EMPRESA.E_MAIL = dr1.Item("email")

            For Each dr As DataRow In dt.Rows
                Dim banda As String = dr("Banda")

                Dim bandaml As Object
                ' Unmatched Banda text falls back to Banda_DA.
                Select Case banda
                    Case "Banda - DA"
                        bandaml = Info.BANDASDOMESTICOANUAL.Banda_DA
                    Case "Banda - DB"
                        bandaml = Info.BANDASDOMESTICOANUAL.Banda_DB
                    Case "Banda - DC"
                        bandaml = Info.BANDASDOMESTICOANUAL.Banda_DC
                    Case "Banda - DD1"
                        bandaml = Info.BANDASDOMESTICOANUAL.Banda_DD1
                    Case "Banda - DD2"
                        bandaml = Info.BANDASDOMESTICOANUAL.Banda_DD2
                    Case "Banda - DE"
                        bandaml = Info.BANDASDOMESTICOANUAL.Banda_DE
                    Case Else
                        bandaml = Info.BANDASDOMESTICOANUAL.Banda_DA
                End Select

                If dr("EnergiaML").ToString <> "" Then
                    dr("EnergiaML") = RoundSys(Double.Parse(dr("EnergiaML")), 4)
                End If
                ' A row with no energy, or zero energy, has no per-unit figures, so they are left
                ' unset.
                If dr("EnergiaML").ToString = "" Then Continue For
                ' Energy is scaled by 1000; for example, 2.5 becomes 2500. Every per-unit figure
                ' below divides by this product.
                bandaml.ENERGIA = RoundSys(CDbl(dr("EnergiaML") * 1000), 4).ToString

                If dr("TotalConImpuestosML").ToString <> "" Then
                    dr("TotalConImpuestosML") = RoundSys(Double.Parse(dr("TotalConImpuestosML")), 4)
                End If
                ' This is the only total copied as an absolute amount, not per unit. It comes
                ' before the zero-energy check, so a row with zero energy still fills ENERGIA and
                ' this field.
                bandaml.ENERGIA_TOTAL_CON_IMPUESTOS = dr("TotalConImpuestosML").ToString
                ' Zero energy would make every division below meaningless, so the remaining fields
                ' of that band keep their initial values.
                If CDbl(dr("EnergiaML")) = 0 Then Continue For

                If dr("EnergiaSinImpuestosML").ToString <> "" Then
                    dr("EnergiaSinImpuestosML") = RoundSys(Double.Parse(dr("EnergiaSinImpuestosML")), 4)
                End If
                ' For example, 1200 over an EnergiaML of 2.5 gives 1200 / 2500 = 0.48.
                bandaml.ENERGIAYSUMINISTRO = RoundSys(CDbl(dr("EnergiaSinImpuestosML") / (dr("EnergiaML") * 1000)), 4).ToString

                If dr("Tarifa2Acceso").ToString <> "" Then
                    dr("Tarifa2Acceso") = RoundSys(Double.Parse(dr("Tarifa2Acceso")), 4)
                End If
                ' For example, a Tarifa2Acceso of 300 gives 300 / 2500 = 0.12.
                bandaml.TARIFA_ACCESO = RoundSys(CDbl(dr("Tarifa2Acceso") / (dr("EnergiaML") * 1000)), 4).ToString

                If dr("AlquilerML").ToString <> "" Then
                    dr("AlquilerML") = RoundSys(Double.Parse(dr("AlquilerML")), 4)
                End If
                ' For example, a rental of 50 gives 50 / 2500 = 0.02.
                bandaml.ALQUILER_EQUIPOS = RoundSys(CDbl(dr("AlquilerML") / (dr("EnergiaML") * 1000)), 4).ToString

                If dr("TotalSinIVAML").ToString <> "" Then
                    dr("TotalSinIVAML") = RoundSys(Double.Parse(dr("TotalSinIVAML")), 4)
                End If
                ' The IVA-and-taxes share is the with-taxes total less the total without IVA,
                ' minus the part of the total without IVA that is not energy or rental. That
                ' difference is divided by the scaled energy. For example, ((1815 − 1500) − (1500
                ' − (1200 + 50))) / 2500 = 65 / 2500 = 0.026. This method never rounds
                ' TotalSinImpuestosML, so that term is used as stored.
                bandaml.IMPUESTOS_E_IVA = RoundSys(CDbl(((dr("TotalConImpuestosML") - dr("TotalSinIVAML")) - (dr("TotalSinIVAML") - (dr("TotalSinImpuestosML") + dr("AlquilerML")))) / (dr("EnergiaML") * 1000)), 4).ToString

            Next

            Info.NOTIFICACION.PAIS = "ES"
            Info.NOTIFICACION.DOMICILIO = dr1.Item("domicilio")
            Info.NOTIFICACION.DIRECCION = dr1.Item("domicilio")
            Info.NOTIFICACION.CODIGO_POSTAL = dr1.Item("CodPostal")
            Info.NOTIFICACION.PROVINCIA = dr1.Item("ciudad")
            Info.NOTIFICACION.MUNICIPIO = dr1.Item("ciudad")
            Info.NOTIFICACION.TELEFONO = dr1.Item("tel")
            Info.NOTIFICACION.FAX = dr1.Item("fax")
            Info.NOTIFICACION.MOVIL = dr1.Item("tel2")
            Info.NOTIFICACION.E_MAIL = dr1.Item("email")

            ' The file is named XMLDomesticoAnual plus the day, and it replaces any earlier file
            ' of that name.
            Dim archivoXml As String = AppPath(True) & "ITC606\XMLDomesticoAnual_" & Format(Now, "dd-MM-yyyy") & ".xml"
            Dim fileS As New StreamWriter(archivoXml)
            Dim serializer As New XmlSerializer(Info.GetType)
            serializer.Serialize(fileS, Info)
            fileS.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' The only way the user leaves the form after a report is written. It closes the form without
    ''' any further action.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
