' Copies one supply point, identified by its CUPS, from the parsed XML pages in toddo into the
' AbonadosPotenciales table on dbSIGE, then hands its consumption data to TraspasarConsumos. The
' customer row is either reused, when the CUPS already exists and the user chose to replace it, or
' created with the next CodAbonado for the company. It is filled with fixed defaults plus values
' translated from the XML: distributor, toll tariff, contracted powers, dates, province, city and
' voltage. Province, city and voltage codes are looked up by their text and, when absent, created
' on the fly with maximum-plus-one codes, so catalogue rows are written before the customer row
' itself. The shared reemplazarExistentes field carries the user's replace or keep answer across
' calls, and traspasados counts each CUPS whose consumption transfer returns.
Imports System.Xml
Imports System.Data.SqlClient
Imports C1.C1Excel
Imports ht4n

Partial Public Class SIPS
    Inherits Form

    ''' <summary>
    ''' Returns nothing; the outcome is signalled through traspasadoEste, traspasados and message
    ''' boxes. Every exception inside is caught and shown to the user, so callers never receive one.
    ''' </summary>
    Private Sub TraspasarCup(ByVal cup As String)
        Try
            ' Searches page by page and stops at the first page holding an Abonado whose cups
            ' string is exactly equal. FirstOrDefault yields Nothing for pages without a match, so
            ' after a fully unsuccessful loop the variable is Nothing.
            Dim abonadoXML As New Abonado
            For Each pag As Pagina In toddo.Paginas
                abonadoXML = pag.Abonados.Where(Function(r As Abonado) r.cups = cup).FirstOrDefault
                If abonadoXML IsNot Nothing Then Exit For
            Next
            ' When the CUPS is not in the XML, nothing is written to the database and traspasados
            ' is left unchanged.
            If abonadoXML Is Nothing Then
                MessageBox.Show("No se ha encontrado el CUPS", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            Dim w_Codprovincia As String = "" 'Codigo de provincia de la instalacion del abonado en SIGE
            Dim w_Codciudad As String = "" 'Codigo de municipio de la instalacion del abonado en SIGE
            Dim w_codigoAbonado As String = ""
            Dim w_empresaPeaje As String = ""
            ' Cb is bound to Ad so that Ad.Update at the end can generate the INSERT or UPDATE for
            ' AbonadosPotenciales from the SELECT * schema. A CommandTimeout of 0 lets this lookup
            ' wait without limit.
            Dim Cmd As New SqlCommand, Ad As New SqlDataAdapter, Cb As New SqlCommandBuilder, Dt As New DataTable
            'Comprobar si el CUPS está repetido. Si lo está ver qué hacemos con el.
            Cmd.Connection = dbSIGE
            Cmd.CommandText = "SELECT * FROM AbonadosPotenciales WHERE CUPS = @cups"
            Cmd.Parameters.AddWithValue("@cups", cup)
            Ad = New SqlDataAdapter
            Cmd.CommandTimeout = 0
            Ad.SelectCommand = Cmd
            Cb.DataAdapter = Ad
            Ad.Fill(Dt)
            ' Cmd2 and Cmd3 are reused for the province, city and tariff queries. Each adapter
            ' gets its own builder, so the catalogue tables can be updated the same way.
            Dim Cmd2 As New SqlCommand, Ad2 As New SqlDataAdapter, Cb2 As New SqlCommandBuilder, Dt2 As New DataTable
            Dim Cmd3 As New SqlCommand, Ad3 As New SqlDataAdapter, Cb3 As New SqlCommandBuilder, Dt3 As New DataTable
            Cmd2.Connection = dbSIGE
            Cmd3.Connection = dbSIGE
            ' reemplazarExistentes works as a three-state answer shared across calls: 0 means not
            ' yet asked, 1 means replace and 2 means keep. Once it is set, later repeated CUPS
            ' follow the same answer without asking again.
            If Dt.Rows.Count > 0 Then
                existe = True
                If reemplazarExistentes = 0 Then
                    If MessageBox.Show("Existen CUPs repetidos. ¿Desea reemplazar la información existente por la nueva?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                        reemplazarExistentes = 1
                    Else
                        reemplazarExistentes = 2
                    End If
                End If
            Else
                existe = False
            End If
            Dim Fila2 As DataRow
            ' There are three outcomes. An existing row with replace keeps row 0 and its
            ' CodAbonado and is updated in place. An existing row with keep sets traspasadoEste to
            ' False and leaves without writing. Otherwise a new row is built.
            If existe And reemplazarExistentes = 1 Then
                Fila2 = Dt.Rows(0)
                w_codigoAbonado = Fila2("CodAbonado")
            ElseIf existe And reemplazarExistentes = 2 Then
                traspasadoEste = False
                Exit Sub
            Else
                Fila2 = Dt.NewRow
                Dim Ad4 As New SqlDataAdapter, Dt4 As New DataTable
                ' Customer codes are numbered per company: if the highest CodAbonado for
                ' CodigoEmpresa is 41, the new one is 42. MAX over no rows returns a single NULL
                ' row, which falls to the IsDBNull branch and starts the numbering at 1.
                Dim Cmd4 As SqlCommand = New SqlCommand("select max(CodAbonado) as Cod from AbonadosPotenciales where empresa = " & CodigoEmpresa & "", dbSIGE)
                Ad4.SelectCommand = Cmd4
                Ad4.Fill(Dt4)
                If Dt4.Rows.Count > 0 Then
                    If Not IsDBNull(Dt4.Rows(0)("Cod")) Then
                        Fila2("CodAbonado") = Dt4.Rows(0)("Cod") + 1
                        w_codigoAbonado = Fila2("CodAbonado")
                    Else
                        Fila2("CodAbonado") = 1
                        w_codigoAbonado = 1
                    End If
                Else
                    Fila2("CodAbonado") = 1
                    w_codigoAbonado = 1
                End If
            End If
            Fila2("Empresa") = CodigoEmpresa
            Fila2("CUPS") = cup
            ' Values of five or more characters are looked up as Entidad in
            ' EmpresasDistribuidoras. If no row matches, ExecuteScalar gives Nothing, which VB
            ' compares as equal to an empty string, so EmpPeaje below becomes 0.
            If abonadoXML.codigoEmpresaDistribuidora.ToString.Count > 4 Then 'El valor del campo del XML está bien informado, buscamos la empresa distribuidora con el mismo valor
                Dim Cmd9 As New SqlCommand("select Codigo from EmpresasDistribuidoras where empresa = " & CodigoEmpresa & " and Entidad = @entidad", dbSIGE)
                Cmd9.Parameters.AddWithValue("@entidad", abonadoXML.codigoEmpresaDistribuidora)
                w_empresaPeaje = Cmd9.ExecuteScalar
            Else 'El código de empresa tiene algún error (longitud, 0 al principio, sólo 0's...)
                ' Shorter values are taken as the code itself with leading zeros removed. For
                ' example, "0031" becomes "31", while "0000" becomes empty and is then stored as
                ' 0.
                w_empresaPeaje = abonadoXML.codigoEmpresaDistribuidora.TrimStart("0")
            End If
            If w_empresaPeaje = "" Then
                Fila2("EmpPeaje") = 0
            Else
                Fila2("EmpPeaje") = w_empresaPeaje
            End If
            ' These fixed defaults apply to every transferred customer; on a replaced row they
            ' overwrite whatever values were there.
            Fila2("Condabo") = "Alta"
            Fila2("aplimax") = "T"
            Fila2("tipocliente") = "C"
            Fila2("facturar") = "Si"
            Fila2("tasamunicipal") = "Si"
            Fila2("alterna") = "No"
            Fila2("medidabaja") = "No"
            Fila2("frec") = 1
            Fila2("frecuenciapor") = 5
            Dim f_dFecha As Date
            ' FechaAlta is set only when the XML date parses. An unparseable date leaves the old
            ' value on a replaced row, or DBNull on a new one.
            If Date.TryParse(abonadoXML.fechaAltaSuministro, f_dFecha) Then
                Fila2("FechaAlta") = Date.Parse(abonadoXML.fechaAltaSuministro)
            End If
            Dim w_tarifaAtrXML As String = ""
            Dim w_tarifaPeaje As String = "" 'Codigo de tarifa de peaje
            If abonadoXML.codigoTarifaATREnVigor <> "" Then
                ' Normalises the ATR tariff by removing dots, capital A and spaces: "2.0 DHA"
                ' becomes "20DH" and "3.0A" becomes "30". The removal is case-sensitive, so a
                ' lowercase a survives.
                w_tarifaAtrXML = abonadoXML.codigoTarifaATREnVigor.Trim.Replace(".", "").Replace("A", "").Replace(" ", "")
                Cmd3.CommandText = "SELECT * FROM TarifasPeajes WHERE empresa = " & CodigoEmpresa & ""
                Ad3 = New SqlDataAdapter
                Ad3.SelectCommand = Cmd3
                Cb3.DataAdapter = Ad3
                Ad3.Fill(Dt3)
                Dim w_Altatension As String = ""
                Dim w_Bajatension As String = ""
                ' The same normalisation is applied to each Texto, and the first matching row
                ' wins. AltaBajaTension "B" means low voltage and any other non-null value means
                ' high voltage; a null leaves both flags as empty strings.
                For Each drTarifa As DataRow In Dt3.Rows
                    If drTarifa("Texto").ToString.Trim.Replace(".", "").Replace("A", "").Replace(" ", "") = w_tarifaAtrXML Then
                        w_tarifaPeaje = drTarifa("Codigo").ToString
                        If Not IsDBNull(drTarifa("AltaBajaTension")) Then
                            If drTarifa("AltaBajaTension") = "B" Then
                                w_Altatension = "No"
                                w_Bajatension = "Si"
                            Else
                                w_Altatension = "Si"
                                w_Bajatension = "No"
                            End If
                        End If
                        Exit For
                    End If
                Next
                ' If no tariff matches, the tariff and voltage columns are left untouched.
                If w_tarifaPeaje <> "" Then
                    Fila2("TarifaPeaje") = w_tarifaPeaje
                    Fila2("TarifaCualificado") = w_tarifaPeaje
                    Fila2("GrupoML") = "1"
                    Fila2("Altatension") = w_Altatension
                    Fila2("bajatension") = w_Bajatension
                End If
            End If
            ' The normalised tariff decides acFactura and which XML powers fill Pot1 to Pot6. Only
            ' the exact text "0.0" is treated as no power, so "0" or "0.00" would still be stored.
            If w_tarifaAtrXML <> "" Then
                If w_tarifaAtrXML = ("20") Or w_tarifaAtrXML = ("21") Then
                    Fila2("acFactura") = "1"
                    ' For single-period tariffs, the contracted power goes to Pot2. It is taken
                    ' from P2 when esCNMC returns True for the toll company, and from P1
                    ' otherwise.
                    If esCNMC(w_empresaPeaje) Then
                        If abonadoXML.potenciasContratadasEnWP2 <> "0.0" Then
                            Fila2("Pot2") = abonadoXML.potenciasContratadasEnWP2
                        End If
                    Else
                        If abonadoXML.potenciasContratadasEnWP1 <> "0.0" Then
                            Fila2("Pot2") = abonadoXML.potenciasContratadasEnWP1
                        End If
                    End If
                ElseIf w_tarifaAtrXML = ("20DH") Or w_tarifaAtrXML = ("21DH") Then
                    ' Two-period tariffs fill Pot1 from P1 and Pot3 from either P3 (when esCNMC is
                    ' True) or P2, leaving Pot2 as it was.
                    Fila2("acFactura") = "2"
                    If esCNMC(w_empresaPeaje) Then
                        If abonadoXML.potenciasContratadasEnWP1 <> "0.0" Then
                            Fila2("Pot1") = abonadoXML.potenciasContratadasEnWP1
                        End If
                        If abonadoXML.potenciasContratadasEnWP3 <> "0.0" Then
                            Fila2("Pot3") = abonadoXML.potenciasContratadasEnWP3
                        End If
                    Else
                        If abonadoXML.potenciasContratadasEnWP1 <> "0.0" Then
                            Fila2("Pot1") = abonadoXML.potenciasContratadasEnWP1
                        End If
                        If abonadoXML.potenciasContratadasEnWP2 <> "0.0" Then
                            Fila2("Pot3") = abonadoXML.potenciasContratadasEnWP2
                        End If
                    End If
                ElseIf w_tarifaAtrXML = ("30") Or w_tarifaAtrXML = ("31") Then
                    Fila2("acFactura") = "3"
                    ' IIf evaluates both arms, and Or does not short-circuit. A Nothing power
                    ' compares as an empty string against "0.0", so it is the Is Nothing test that
                    ' sends it to DBNull.
                    Fila2("Pot1") = IIf(abonadoXML.potenciasContratadasEnWP1 Is Nothing Or abonadoXML.potenciasContratadasEnWP1 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP1)
                    Fila2("Pot2") = IIf(abonadoXML.potenciasContratadasEnWP2 Is Nothing Or abonadoXML.potenciasContratadasEnWP2 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP2)
                    Fila2("Pot3") = IIf(abonadoXML.potenciasContratadasEnWP3 Is Nothing Or abonadoXML.potenciasContratadasEnWP3 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP3)
                    Fila2("Pot4") = IIf(abonadoXML.potenciasContratadasEnWP4 Is Nothing Or abonadoXML.potenciasContratadasEnWP4 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP4)
                    Fila2("Pot5") = IIf(abonadoXML.potenciasContratadasEnWP5 Is Nothing Or abonadoXML.potenciasContratadasEnWP5 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP5)
                    Fila2("Pot6") = IIf(abonadoXML.potenciasContratadasEnWP6 Is Nothing Or abonadoXML.potenciasContratadasEnWP6 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP6)
                ElseIf w_tarifaAtrXML = ("60") Or w_tarifaAtrXML = ("61") Then
                    Fila2("acFactura") = "6"
                    Fila2("Pot1") = IIf(abonadoXML.potenciasContratadasEnWP1 Is Nothing Or abonadoXML.potenciasContratadasEnWP1 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP1)
                    Fila2("Pot2") = IIf(abonadoXML.potenciasContratadasEnWP2 Is Nothing Or abonadoXML.potenciasContratadasEnWP2 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP2)
                    Fila2("Pot3") = IIf(abonadoXML.potenciasContratadasEnWP3 Is Nothing Or abonadoXML.potenciasContratadasEnWP3 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP3)
                    Fila2("Pot4") = IIf(abonadoXML.potenciasContratadasEnWP4 Is Nothing Or abonadoXML.potenciasContratadasEnWP4 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP4)
                    Fila2("Pot5") = IIf(abonadoXML.potenciasContratadasEnWP5 Is Nothing Or abonadoXML.potenciasContratadasEnWP5 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP5)
                    Fila2("Pot6") = IIf(abonadoXML.potenciasContratadasEnWP6 Is Nothing Or abonadoXML.potenciasContratadasEnWP6 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP6)
                Else
                    ' Any other tariff text copies all six powers but leaves acFactura unset.
                    Fila2("Pot1") = IIf(abonadoXML.potenciasContratadasEnWP1 Is Nothing Or abonadoXML.potenciasContratadasEnWP1 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP1)
                    Fila2("Pot2") = IIf(abonadoXML.potenciasContratadasEnWP2 Is Nothing Or abonadoXML.potenciasContratadasEnWP2 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP2)
                    Fila2("Pot3") = IIf(abonadoXML.potenciasContratadasEnWP3 Is Nothing Or abonadoXML.potenciasContratadasEnWP3 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP3)
                    Fila2("Pot4") = IIf(abonadoXML.potenciasContratadasEnWP4 Is Nothing Or abonadoXML.potenciasContratadasEnWP4 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP4)
                    Fila2("Pot5") = IIf(abonadoXML.potenciasContratadasEnWP5 Is Nothing Or abonadoXML.potenciasContratadasEnWP5 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP5)
                    Fila2("Pot6") = IIf(abonadoXML.potenciasContratadasEnWP6 Is Nothing Or abonadoXML.potenciasContratadasEnWP6 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP6)
                End If
            Else
                ' Without a tariff in the XML, all six powers are copied the same way, with "0.0"
                ' or Nothing stored as DBNull.
                Fila2("Pot1") = IIf(abonadoXML.potenciasContratadasEnWP1 Is Nothing Or abonadoXML.potenciasContratadasEnWP1 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP1)
                Fila2("Pot2") = IIf(abonadoXML.potenciasContratadasEnWP2 Is Nothing Or abonadoXML.potenciasContratadasEnWP2 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP2)
                Fila2("Pot3") = IIf(abonadoXML.potenciasContratadasEnWP3 Is Nothing Or abonadoXML.potenciasContratadasEnWP3 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP3)
                Fila2("Pot4") = IIf(abonadoXML.potenciasContratadasEnWP4 Is Nothing Or abonadoXML.potenciasContratadasEnWP4 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP4)
                Fila2("Pot5") = IIf(abonadoXML.potenciasContratadasEnWP5 Is Nothing Or abonadoXML.potenciasContratadasEnWP5 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP5)
                Fila2("Pot6") = IIf(abonadoXML.potenciasContratadasEnWP6 Is Nothing Or abonadoXML.potenciasContratadasEnWP6 = "0.0", DBNull.Value, abonadoXML.potenciasContratadasEnWP6)
            End If
            ' Empty or missing dates are stored as DBNull rather than as an empty string.
            Fila2("UltimoCambioContrato") = IIf(abonadoXML.fechaUltimoMovimientoContrato Is Nothing Or abonadoXML.fechaUltimoMovimientoContrato = "", DBNull.Value, abonadoXML.fechaUltimoMovimientoContrato)
            Fila2("FechaAltaComer") = IIf(abonadoXML.fechaUltimoCambioComercializador Is Nothing Or abonadoXML.fechaUltimoCambioComercializador = "", DBNull.Value, abonadoXML.fechaUltimoCambioComercializador)
            ' DBNull's text is empty, so VencimientoContrato is derived only when FechaAltaComer
            ' holds a parseable date; it is set to that date plus one year.
            If Date.TryParse(Fila2("FechaAltaComer").ToString, f_dFecha) Then
                Dim w_fDate As Date = Date.Parse(abonadoXML.fechaUltimoCambioComercializador)
                Fila2("VencimientoContrato") = w_fDate.AddYears(1)
            End If
            If Not abonadoXML.fechaLimiteDerechosReconocidos Is Nothing Then
                If Date.TryParse(abonadoXML.fechaLimiteDerechosReconocidos, f_dFecha) Then
                    Dim w_fDate As Date = Date.Parse(abonadoXML.fechaLimiteDerechosReconocidos)
                    ' A year of 9999 is skipped, leaving the column as it was.
                    If w_fDate.Year <> 9999 Then
                        Fila2("LimiteDerechosExtension") = Date.Parse(abonadoXML.fechaLimiteDerechosReconocidos)
                    End If
                End If
            End If
            If Not abonadoXML.fechaUltimaLectura Is Nothing Then
                If Date.TryParse(abonadoXML.fechaUltimaLectura, f_dFecha) Then
                    Dim w_fDate As Date = Date.Parse(abonadoXML.fechaUltimaLectura)
                    ' The same rule applies to the last reading: only parseable dates with a year
                    ' other than 9999 are stored.
                    If w_fDate.Year <> 9999 Then
                        Fila2("UltimaLectura") = Date.Parse(abonadoXML.fechaUltimaLectura)
                    End If
                End If
            End If
            ' Province codes are resolved by name within the company. The city lookup is nested
            ' here because it needs the province code, so without a province neither Ciudad nor
            ' ProvinciaSum is set.
            If Not abonadoXML.codigoProvinciaPS Is Nothing Then
                Dt2 = New DataTable
                Cmd2.CommandText = "SELECT * FROM TablaProvincias WHERE [prov-emp] = " & CodigoEmpresa & " and [prov-nom] = @provincia"
                ' Cmd2 is reused, so any earlier parameter must be cleared before @provincia is
                ' added.
                Cmd2.Parameters.Clear()
                Cmd2.Parameters.AddWithValue("@provincia", abonadoXML.codigoProvinciaPS.Trim.Replace("'", ""))
                Ad2 = New SqlDataAdapter
                Ad2.SelectCommand = Cmd2
                Cb2.DataAdapter = Ad2
                Ad2.Fill(Dt2)
                If Dt2.Rows.Count > 0 Then
                    w_Codprovincia = Dt2.Rows(0)("prov-cod")
                Else
                    ' A missing province is created with the company's highest prov-cod plus one,
                    ' or 1 if there is none. It is saved through Ad2.Update via the builder bound
                    ' to Ad2, before the customer row itself is written.
                    Dim w_Cod As Object = New SqlCommand("select max([prov-cod]) from TablaProvincias where [prov-emp] = " & CodigoEmpresa & "", dbSIGE).ExecuteScalar
                    If IsDBNull(w_Cod) Then
                        w_Codprovincia = 1
                    Else
                        w_Codprovincia = w_Cod + 1
                    End If
                    Dim Fila5 As DataRow = Dt2.NewRow
                    Fila5("prov-emp") = CodigoEmpresa
                    Fila5("prov-cod") = w_Codprovincia
                    Fila5("prov-nom") = abonadoXML.codigoProvinciaPS.Trim.Replace("'", "")
                    Dt2.Rows.Add(Fila5)
                    Ad2.Update(Dt2)
                End If
                If Not abonadoXML.municipioPS Is Nothing Then
                    Dt2 = New DataTable
                    Cmd2.CommandText = "SELECT * FROM Ciudades WHERE empresa = " & CodigoEmpresa & " and provincia = " & w_Codprovincia & " and [texto-ciudad] = @ciudad"
                    Cmd2.Parameters.Clear()
                    ' The city name is cut at the first "/" and then at the first "-". For
                    ' example, "Vitoria-Gasteiz" is searched as "Vitoria", and "A/B" as "A".
                    Cmd2.Parameters.AddWithValue("@ciudad", abonadoXML.municipioPS.Trim.Replace("'", "").Split("/")(0).Split("-")(0))
                    Ad2 = New SqlDataAdapter
                    Ad2.SelectCommand = Cmd2
                    Cb2.DataAdapter = Ad2
                    Ad2.Fill(Dt2)
                    If Dt2.Rows.Count > 0 Then
                        w_Codciudad = Dt2.Rows(0)("codigo")
                    Else
                        ' New city codes are the company-wide maximum plus one, not a maximum per
                        ' province.
                        Dim w_CodigoCiudad As Object = New SqlCommand("select max(codigo) from Ciudades where empresa = " & CodigoEmpresa & "", dbSIGE).ExecuteScalar
                        If IsDBNull(w_CodigoCiudad) Then
                            w_Codciudad = 1
                        Else
                            w_Codciudad = w_CodigoCiudad + 1
                        End If
                        ' The same code and name are first inserted into CiudadesSuministros. Any
                        ' error there is ignored, so the Ciudades row below is still created.
                        Try
                            If Not abonadoXML.codigoPostalPS Is Nothing Then
                                Dim Cmd6 As SqlCommand = New SqlCommand("Insert into CiudadesSuministros values(" & CodigoEmpresa & ", " & w_Codciudad & ", @ciudad, @codigoPostal," & w_Codprovincia & ")", dbSIGE)
                                Cmd6.Parameters.AddWithValue("@ciudad", abonadoXML.municipioPS.Trim.Replace("'", "").Split("/")(0).Split("-")(0))
                                Cmd6.Parameters.AddWithValue("@codigoPostal", abonadoXML.codigoPostalPS.Trim)
                                Cmd6.ExecuteNonQuery()
                            Else
                                ' Without a postal code, an empty string is stored in its place.
                                Dim Cmd6 As SqlCommand = New SqlCommand("Insert into CiudadesSuministros values(" & CodigoEmpresa & ", " & w_Codciudad & ", @ciudad,''," & w_Codprovincia & ")", dbSIGE)
                                Cmd6.Parameters.AddWithValue("@ciudad", abonadoXML.municipioPS.Trim.Replace("'", "").Split("/")(0).Split("-")(0))
                                Cmd6.ExecuteNonQuery()
                            End If
                        Catch ex As Exception
                        End Try
                        ' The Ciudades row is added through Ad2's builder, using the same cut-down
                        ' name and the province code resolved above.
                        Dim Fila6 As DataRow = Dt2.NewRow
                        Fila6("empresa") = CodigoEmpresa
                        Fila6("codigo") = w_Codciudad
                        Fila6("texto-ciudad") = abonadoXML.municipioPS.Trim.Replace("'", "").Split("/")(0).Split("-")(0)
                        If Not abonadoXML.codigoPostalPS Is Nothing Then Fila6("codigo-postal") = abonadoXML.codigoPostalPS.Trim
                        Fila6("provincia") = w_Codprovincia
                        Dt2.Rows.Add(Fila6)
                        Ad2.Update(Dt2)
                    End If
                End If
            End If
            ' Street fields are cleared. DireccionUnica receives the full municipality text,
            ' uncut, unlike the name used for the city lookup.
            Fila2("Domicilio") = DBNull.Value
            Fila2("NumDomicilio") = DBNull.Value
            Fila2("extnumerodomici1") = ""
            Fila2("ampextension1") = ""
            If Not abonadoXML.municipioPS Is Nothing Then
                Fila2("DireccionUnica") = abonadoXML.municipioPS
            End If
            ' Ciudad and ProvinciaSum are written only when a code was found or created above.
            If w_Codciudad.ToString <> "" Then
                Fila2("Ciudad") = w_Codciudad
            End If
            If Not abonadoXML.codigoPostalPS Is Nothing Then
                Fila2("DistriPostal") = abonadoXML.codigoPostalPS
            End If
            If w_Codprovincia.ToString <> "" Then
                Fila2("ProvinciaSum") = w_Codprovincia
            End If
            ' Voltage is resolved by its description. ExecuteScalar returns Nothing when no row
            ' matches, and a new code is then created as the company maximum plus one.
            If abonadoXML.codigoTensionV.ToString <> "" Then
                Dim Cmd7 As SqlCommand = New SqlCommand("select CODIGO from TENSIONSUMINISTRO where empresa = " & CodigoEmpresa & " and DESCRIPCION = @descripcion", dbSIGE)
                Cmd7.Parameters.AddWithValue("@descripcion", abonadoXML.codigoTensionV.Trim)
                Dim w_Tensión As Object = Cmd7.ExecuteScalar
                If Not w_Tensión Is Nothing Then
                    Fila2("Tensión") = w_Tensión
                Else
                    Dim w_Cod As Object = New SqlCommand("select max(codigo) from tensionsuministro where empresa = " & CodigoEmpresa & "", dbSIGE).ExecuteScalar
                    If IsDBNull(w_Cod) Then
                        w_Tensión = 1
                    Else
                        w_Tensión = w_Cod + 1
                    End If
                    Cmd7 = New SqlCommand("Insert into TENSIONSUMINISTRO (Empresa,Codigo,descripcion) values(" & CodigoEmpresa & ", " & w_Tensión & ", @descripcion)", dbSIGE)
                    Cmd7.Parameters.AddWithValue("@descripcion", abonadoXML.codigoTensionV.Trim)
                    Cmd7.ExecuteNonQuery()
                    Fila2("Tensión") = w_Tensión
                End If
            Else
                ' An empty voltage in the XML stores an empty string in Tensión.
                Fila2("Tensión") = ""
            End If
            ' A replaced row already belongs to Dt and was edited in place, so only a new row is
            ' added here. Ad.Update then issues an INSERT or UPDATE through Cb, and the row is
            ' committed even if the consumption step later stops.
            If Not existe Then Dt.Rows.Add(Fila2)
            Ad.Update(Dt)
            ' Counts the stored consumptions for the customer code; for a replaced customer, this
            ' is the reused CodAbonado.
            Dim Cmd8 As SqlCommand = New SqlCommand("select count(*) from PotencialesConsumos where empresa = " & CodigoEmpresa & " and cliente = " & w_codigoAbonado, dbSIGE)
            Dim w_Consumos As Object = Cmd8.ExecuteScalar
            If w_Consumos > 0 Then
                ' The same shared flag decides here, so a user who has already answered for
                ' customers is not asked again about consumptions.
                If reemplazarExistentes = 0 Then
                    If MessageBox.Show("Existen consumos repetidos. ¿Desea reemplazar la información existente por la nueva?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                        reemplazarExistentes = 1
                    Else
                        reemplazarExistentes = 2
                    End If
                End If
            End If
            ' Replace deletes all of this customer's consumptions before TraspasarConsumos writes
            ' the new ones. It passes the normalised tariff and the esCNMC result for the toll
            ' company.
            If w_Consumos > 0 And reemplazarExistentes = 1 Then
                Cmd8 = New SqlCommand("delete from PotencialesConsumos where empresa = " & CodigoEmpresa & " and cliente = " & w_codigoAbonado, dbSIGE)
                Cmd8.ExecuteNonQuery()
                TraspasarConsumos(cup, w_codigoAbonado, w_tarifaAtrXML, esCNMC(w_empresaPeaje))
            ElseIf w_Consumos > 0 And reemplazarExistentes = 2 Then
                ' The customer row was already saved by Ad.Update above, but the existing
                ' consumptions are kept and this CUPS is not counted.
                Exit Sub
            Else
                ' When there are no stored consumptions, the transfer runs directly.
                TraspasarConsumos(cup, w_codigoAbonado, w_tarifaAtrXML, esCNMC(w_empresaPeaje))
            End If
            ' The CUPS is counted only when the consumption transfer was reached and returned.
            traspasados += 1
        Catch ex As Exception
            ' Any exception shows its message and ends the method without counting the CUPS.
            ' Catalogue and customer rows written before the failure stay in the database.
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Exit Sub
        End Try
    End Sub

End Class
