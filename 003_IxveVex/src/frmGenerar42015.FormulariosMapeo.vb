' Builds two semicolon-separated text files for the previous calendar year from billing data: one
' lists 20-character supply codes with their CINI and transformer centre, the other lists
' municipal tax totals, either per municipality or as one overall total. Each form method follows
' the same path. It reads a driving list, drops and recreates a scratch table whose empty schema
' supplies the columns of an in-memory DataTable, and adds one row per item that passes its
' lookups. It then writes that table to a file under the application path and reports the outcome
' in a message box. All queries share the open connection db and the company code CodigoEmpresa,
' and helper functions resolve the distributor code, the municipality code with its check digit,
' and CINI codes.
Imports System.IO
Imports System.Data.SqlClient

Partial Public Class frmGenerar42015
    Inherits System.Windows.Forms.Form

#Region "Código para formularios a mapeo"


#Region "Formularios"

    ''' <summary>
    ''' Writes form 20: one line per distinct 20-character CUPS billed last year, holding the
    ''' distributor code, CUPS, CINI and centre code; a CUPS is left out when its invoice or toll
    ''' lookups find nothing.
    ''' </summary>
    Private Sub Formulario20()
        Try
            Dim nDistribuidora As String
            ' CodigoEmpR1 falls back to "R1-" when the company row is missing or its oficio is
            ' NULL, so the first field and the file name always get some value.
            nDistribuidora = CodigoEmpR1(CodigoEmpresa)
            ' The year comes from the clock: a run during 2016 selects 2015 data, and every later
            ' query in the loop uses the same Now.Year - 1.
            Dim seleccion As String = "select distinct(left(CUPS,20)) as CUPS from recibografico WHERE empresa = " & CodigoEmpresa & " AND YEAR(fecha) = " & Now.Year - 1
            Dim cmbCli As New SqlClient.SqlCommand(seleccion, db)
            Dim DAcli As New SqlClient.SqlDataAdapter(cmbCli)
            Dim tabcli As New DataTable
            DAcli.Fill(tabcli)

            ' Returning here, before the drop, leaves any scratch table from an earlier run in
            ' place.
            If tabcli.Rows.Count = 0 Then
                MsgBox("Formulario 20 - No hay datos para procesar Fichero.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            Dim ComandoEliminar As New SqlClient.SqlCommand("Drop table " & nombretabla20 & "", db)

            ' The drop fails on the first run because the table does not exist yet; that error is
            ' ignored so the CREATE below still runs.
            Try
                ComandoEliminar.ExecuteNonQuery()
            Catch

            End Try

            ' The column types here become the columns of dt2; of these, only COD_DIS, cups, cini
            ' and ct reach the output file.
            ComandoEliminar.CommandText = "CREATE TABLE " & nombretabla20 & " ( COD_DIS nvarchar(6), cups nvarchar(30), cini nvarchar(8), ct nvarchar(20),  tension nvarchar(12), tipo nvarchar(1), potencia float, año int)"
            ComandoEliminar.ExecuteNonQuery()


            ' The table was just created empty, so Fill loads only its schema, which lets NewRow
            ' produce rows with these typed columns.
            Dim Comando2 As New SqlClient.SqlCommand("Select * from " & nombretabla20 & "", db)
            Dim ad2 As New SqlClient.SqlDataAdapter(Comando2)
            Dim dt2 As New DataTable
            ad2.Fill(dt2)
            Dim dts2 As New SqlClient.SqlCommandBuilder(ad2)

            Dim fila As DataRow

            For Each fila In tabcli.Rows
                Dim CmdConsulta As String = ""

                'Consulta que recoge tanto los abonados con CUPS, como los que no
                CmdConsulta = "select distinct left(recibografico.cups,20) as CUPS, abonados.codabonado, centros.codcentro, centros.Potencia, centros.Tension, centros.TipoInstalacion, centros.codigocini from recibografico LEFT JOIN abonados ON recibografico.empresa = abonados.empresa AND recibografico.codabonado = abonados.codabonado " & _
                    "  left join centros on abonados.empresa = centros.empresa and abonados.centrotransformacion = centros.codcentro " & _
                    " where recibografico.empresa=" & CodigoEmpresa & " and left(recibografico.cups,20) = @cups AND YEAR(recibografico.fecha) = " & Now.Year - 1 & " " & _
                    " order by cups "

                Dim CmdCliente As New SqlClient.SqlCommand(CmdConsulta, db)
                CmdCliente.Parameters.Add("@cups", SqlDbType.NVarChar).Value = fila.Item("CUPS")
                Dim DACliente As New SqlClient.SqlDataAdapter(CmdCliente)
                Dim TabCliente As New DataTable
                DACliente.Fill(TabCliente)

                Dim Fila2 As DataRow = dt2.NewRow

                Fila2.Item("COD_DIS") = nDistribuidora


                Fila2.Item("cups") = fila.Item("Cups")

                ' TabCliente has at least one row for any non-NULL CUPS, because it came from the
                ' same recibografico filter and the joins are left joins. A NULL CUPS matches no
                ' row and is left out. Only the first row is used, so when a CUPS maps to several
                ' abonados or centres, the one returned first wins.
                If TabCliente.Rows.Count = 0 Then Continue For
                ' When the centre has no stored CINI, the code is derived from the centre's power,
                ' installation type and tension; a NULL value becomes an empty string through
                ' ToString, so missing centre data still reaches getCINIFrm11.
                If TabCliente.Rows(0)("CodigoCINI") Is DBNull.Value Or TabCliente.Rows(0)("CodigoCINI").ToString = "" Then
                    Fila2.Item("cini") = getCINIFrm11(TabCliente.Rows(0)("Potencia").ToString, TabCliente.Rows(0)("TipoInstalacion").ToString, TabCliente.Rows(0)("Tension").ToString)
                Else
                    Fila2.Item("cini") = TabCliente.Rows(0)("CodigoCINI")
                End If

                ' CodCentro is DBNull when the left join found no centre, which later shows up as
                ' an empty last field.
                Fila2.Item("ct") = TabCliente.Rows(0)("CodCentro")

                If Not TabCliente.Rows(0)("potencia").ToString = "" Then
                    Fila2.Item("potencia") = TabCliente.Rows(0)("potencia")
                Else
                    Fila2.Item("potencia") = DBNull.Value
                End If

                ' The first invoice lookup goes by the abonado of the first matching row; only
                ' whether rows exist is checked, so the descending bimlectura order does not
                ' affect the output.
                Dim cmdFactura As New SqlClient.SqlCommand("select r.CUPS,r.cnae,r.pckw_ab,r.potenciafacturar, t.CodigoCNE as tarifa from recibografico r" & _
                                                           " left join TarifasAccesoCNE t on r.empresa = t.Empresa  and r.tarifa = t.Codigo" & _
                                                           " where r.empresa=@empresa And CodAbonado=@abonado And year(fecha) = " & Now.Year - 1 & "  order by r.bimlectura desc", db)
                ' If no abonado was joined, this parameter is NULL, no row matches CodAbonado =
                ' NULL, and control falls through to the CUPS-based lookup below.
                cmdFactura.Parameters.Add("@abonado", SqlDbType.Int).Value = TabCliente.Rows(0)("CodAbonado")
                cmdFactura.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmdFactura.CommandTimeout = 0
                Dim adFactura As New SqlClient.SqlDataAdapter(cmdFactura)
                Dim tablaFactura As New DataTable
                adFactura.Fill(tablaFactura)

                ' Only when both the abonado lookup and the CUPS lookup return nothing is this
                ' CUPS dropped from the file.
                If tablaFactura.Rows.Count = 0 Then
                    cmdFactura = New SqlClient.SqlCommand("select r.CUPS,r.cnae,r.pckw_ab,r.potenciafacturar, t.CodigoCNE as tarifa from recibografico r" & _
                                                           " left join TarifasAccesoCNE t on r.empresa = t.Empresa  and r.tarifa = t.Codigo" & _
                                                           " where r.empresa=@empresa And left(CUPS,20)=@cups And year(fecha) = " & Now.Year - 1 & "  order by r.bimlectura desc", db)
                    cmdFactura.Parameters.Add("@cups", SqlDbType.NVarChar).Value = fila.Item("CUPS")
                    cmdFactura.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                    cmdFactura.CommandTimeout = 0
                    Dim adFactura2 As New SqlClient.SqlDataAdapter(cmdFactura)
                    Dim tablaFactura2 As New DataTable
                    adFactura2.Fill(tablaFactura2)

                    If tablaFactura2.Rows.Count = 0 Then
                        Continue For
                    End If
                End If


                ' The inner join keeps only invoices that have a toll invoice with the same
                ' company, year, month (bimlectura), abonado and invoice number; a CUPS with no
                ' such pairing is skipped.
                Dim cmdPeajes As New SqlClient.SqlCommand("select potfactp1,potfactp2,potfactp3,potfactp4,potfactp5,potfactp6 from recibografico r inner join FacturaPeaje f on r.empresa=f.empresa  and r.añolectura=f.año and r.bimlectura=f.mes and r.codabonado=f.codabonado and r.numfactura=f.numfactura " & _
                                                          "where f.empresa=@empresa and left(CUPS,20) = @cups and year(fecha) = " & Now.Year - 1 & " order by Mes desc", db)
                ' CUPS already holds left(CUPS,20) from the first query, so it is passed as is.
                cmdPeajes.Parameters.Add("@cups", SqlDbType.NVarChar).Value = fila.Item("CUPS")
                cmdPeajes.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmdPeajes.CommandTimeout = 0
                Dim adPeajes As New SqlClient.SqlDataAdapter(cmdPeajes)
                Dim tablaPeajes As New DataTable
                adPeajes.Fill(tablaPeajes)

                If tablaPeajes.Rows.Count = 0 Then
                    Continue For
                End If

                ' Año is set only for rows that passed every lookup, just before the row is added.
                Fila2.Item("año") = Now.Year - 1

                dt2.Rows.Add(Fila2)

            Next

            ' For a run in 2016 with oficio R1-123, the file is CIR4_2015_20_R1-123_2015.txt in
            ' the application folder; False overwrites any existing file.
            Dim CFS2 As New System.IO.StreamWriter(AppPath(True) & "\CIR4_2015_20_" & nDistribuidora & "_" & Now.Year - 1 & ".txt", False)
            Dim rowItems As Object

            For Each fila2 As DataRow In dt2.Rows

                ' IIf turns a NULL or empty value into an empty field; each line holds four fields
                ' and ends after ct without a trailing semicolon.
                rowItems = IIf(fila2("COD_DIS").ToString <> "", fila2("COD_DIS").ToString, "") & ";"
                CFS2.Write(rowItems)

                rowItems = IIf(fila2("cups").ToString <> "", fila2("cups").ToString, "") & ";"
                CFS2.Write(rowItems)


                rowItems = IIf(fila2("cini").ToString <> "", fila2("cini").ToString, "") & ";"
                CFS2.Write(rowItems)

                rowItems = IIf(fila2("ct").ToString <> "", fila2("ct").ToString, "") & vbNewLine
                CFS2.Write(rowItems)
            Next

            CFS2.Close()

            MessageBox.Show("Formulario 20 - Fichero creado correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        Catch ex As Exception
            ' Any failure in the steps above ends the method here and shows only the exception
            ' text.
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)


        End Try
    End Sub

    ''' <summary>
    ''' Writes form 26D with the previous year's municipal tax: one line per municipality and
    ''' province pair when rbDiferenciado is checked, otherwise a single total line with blank
    ''' location fields.
    ''' </summary>
    Private Sub Formulario26D()
        Try
            Dim nDistribuidora As String
            nDistribuidora = CodigoEmpR1(CodigoEmpresa)
            ' The left joins can yield NULL INE codes for a town or province missing from Ciudades
            ' or Tablaprovincias; such pairs still appear in the list.
            Dim seleccion As String = "select distinct c.CodigoINE as municipio, p.CodigoINE as provincia from ImpuestoMunicipalFacturas i " & _
                    " left join Ciudades c on i.Empresa = c.Empresa and i.Poblacion = c.codigo " & _
                    " left join Tablaprovincias p on c.empresa = p.[prov-emp] and p.[prov-cod] = c.Provincia " & _
                    " where i.Empresa = " & CodigoEmpresa & " and Año = " & Now.Year - 1 & " "
            Dim cmbCli As New SqlClient.SqlCommand(seleccion, db)
            Dim DAcli As New SqlClient.SqlDataAdapter(cmbCli)
            Dim tabcli As New DataTable
            DAcli.Fill(tabcli)

            If tabcli.Rows.Count = 0 Then
                MsgBox("Formulario 26D - No hay datos para procesar Fichero.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' As in form 20, the drop is allowed to fail when the table does not exist, and the
            ' table is then recreated empty so its schema can shape dt2.
            Dim ComandoEliminar As New SqlClient.SqlCommand("Drop table " & nombretabla26D & "", db)


            Try
                ComandoEliminar.ExecuteNonQuery()
            Catch

            End Try

            ComandoEliminar.CommandText = "CREATE TABLE " & nombretabla26D & " (COD_DIS nvarchar(6), municipio nvarchar(4),provincia nvarchar(2), tasa float, año int)"
            ComandoEliminar.ExecuteNonQuery()


            Dim Comando2 As New SqlClient.SqlCommand("Select * from " & nombretabla26D & "", db)
            Dim ad2 As New SqlClient.SqlDataAdapter(Comando2)
            Dim dt2 As New DataTable
            ad2.Fill(dt2)
            Dim dts2 As New SqlClient.SqlCommandBuilder(ad2)

            'Si se elige el tipo de declaración diferenciado
            If rbDiferenciado.Checked Then
                For Each fila As DataRow In tabcli.Rows

                    ' The sum is rounded to two decimals in SQL. An aggregate without GROUP BY
                    ' returns one row even when nothing matches, so the check below passes and
                    ' impuesto is then NULL, which later prints as an empty tasa field.
                    Dim consulta As String = "select round(sum(i.Impuesto),2) as impuesto from ImpuestoMunicipalFacturas i " & _
                    " left join Ciudades c on i.Empresa = c.Empresa and i.Poblacion = c.codigo " & _
                    " left join Tablaprovincias p on c.empresa = p.[prov-emp] and p.[prov-cod] = c.Provincia " & _
                    " where i.Empresa = " & CodigoEmpresa & " and Año = " & Now.Year - 1 & _
                    " and c.CodigoINE = @municipio and p.CodigoINE = @provincia "


                    Dim cmbConsulta As New SqlClient.SqlCommand(consulta, db)
                    cmbConsulta.Parameters.Add("@municipio", SqlDbType.NVarChar).Value = fila("municipio")
                    cmbConsulta.Parameters.Add("@provincia", SqlDbType.NVarChar).Value = fila("provincia")

                    Dim adConsulta As New SqlClient.SqlDataAdapter(cmbConsulta)
                    Dim tablaConsulta As New DataTable
                    adConsulta.Fill(tablaConsulta)

                    If tablaConsulta.Rows.Count > 0 Then
                        Dim Fila2 As DataRow = dt2.NewRow

                        Fila2.Item("COD_DIS") = nDistribuidora
                        ' A 5-character code is looked up as is and a 6-character code by its
                        ' first five characters; any other length leaves municipio NULL, so that
                        ' field prints empty.
                        If fila("municipio").ToString.Length = 5 Then
                            Fila2.Item("municipio") = getMunicipioINE(fila("municipio").ToString)
                        ElseIf fila("municipio").ToString.Length = 6 Then
                            Fila2.Item("municipio") = getMunicipioINE(fila("municipio").ToString.Substring(0, 5))
                        End If

                        ' Only a 5-character province code is cut to its first two characters, for
                        ' example 12345 to 12; other lengths leave provincia NULL.
                        If fila("provincia").ToString.Length = 5 Then
                            Fila2.Item("provincia") = fila("provincia").ToString.Substring(0, 2)
                        End If

                        Fila2.Item("tasa") = tablaConsulta.Rows(0)("impuesto")

                        Fila2.Item("año") = Now.Year - 1

                        dt2.Rows.Add(Fila2)
                    End If
                Next
            Else 'Si es agregado
                ' Aggregated mode sums every tax row of the year into one figure, with no
                ' municipality or province filter.
                Dim consulta As String = "select round(sum(i.Impuesto),2) as impuesto from ImpuestoMunicipalFacturas i " & _
                    " left join Ciudades c on i.Empresa = c.Empresa and i.Poblacion = c.codigo " & _
                    " left join Tablaprovincias p on c.empresa = p.[prov-emp] and p.[prov-cod] = c.Provincia " & _
                    " where i.Empresa = " & CodigoEmpresa & " and Año = " & Now.Year - 1 & ""


                Dim cmdConsulta As New SqlClient.SqlCommand(consulta, db)
                Dim adConsulta As New SqlClient.SqlDataAdapter(cmdConsulta)
                Dim tablaConsulta As New DataTable
                adConsulta.Fill(tablaConsulta)

                If tablaConsulta.Rows.Count > 0 Then
                    Dim Fila2 As DataRow = dt2.NewRow
                    Fila2.Item("COD_DIS") = nDistribuidora
                    Fila2.Item("municipio") = ""
                    Fila2.Item("provincia") = ""
                    Fila2.Item("tasa") = tablaConsulta.Rows(0)("impuesto")

                    Fila2.Item("año") = Now.Year - 1

                    dt2.Rows.Add(Fila2)
                End If
            End If

            Dim CFS2 As New System.IO.StreamWriter(AppPath(True) & "\CIR4_2015_26D_" & nDistribuidora & "_" & Now.Year - 1 & ".txt", False)

            For Each fila2 As DataRow In dt2.Rows

                CFS2.Write(IIf(fila2("COD_DIS").ToString <> "", fila2("COD_DIS").ToString, "") & ";")
                CFS2.Write(IIf(fila2("municipio").ToString <> "", fila2("municipio").ToString, "") & ";")
                CFS2.Write(IIf(fila2("provincia").ToString <> "", fila2("provincia").ToString, "") & ";")
                ' The value is parsed back and formatted with two decimals, so 1234.5 prints as
                ' 1234.50. The decimal separator follows the current culture, and a NULL tasa
                ' prints as an empty field.
                If fila2("tasa").ToString <> "" Then
                    CFS2.Write(IIf(fila2("tasa").ToString <> "", Format(Double.Parse((fila2("tasa"))), "0.00"), "") & ";")
                Else
                    CFS2.Write(";")
                End If
                ' Año closes each five-field line.
                CFS2.Write(IIf(fila2("año").ToString <> "", fila2("año").ToString, "") & vbNewLine)

            Next


            CFS2.Close()

            MessageBox.Show("Formulario 26D - Fichero creado correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try
    End Sub


#End Region


    ''' <summary>
    ''' Closes the form; any error raised while closing is shown instead of propagating.
    ''' </summary>
    Private Sub Salir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Salir.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


#Region "Funciones"

    ''' <summary>
    ''' Returns the company's oficio value, used as the distributor code in file names and first
    ''' fields. The query uses the shared CodigoEmpresa rather than the Empresa argument.
    ''' </summary>
    Private Function CodigoEmpR1(ByVal Empresa) As String
        On Error GoTo errores
        Dim TomarDatos As New SqlClient.SqlCommand("select oficio from empresa where CodigoEmpresa = " & CodigoEmpresa & "", db)
        Dim tomaD As New SqlClient.SqlDataAdapter(TomarDatos)
        Dim RsTemp As New DataTable
        tomaD.Fill(RsTemp)

        ' With On Error and Resume Next, a failed query shows its message and then continues from
        ' this line, so the function still returns "R1-".
        CodigoEmpR1 = "R1-"
        ' A nonzero row count converts to True, so only the first row's oficio is taken.
        If RsTemp.Rows.Count Then
            If Not IsDBNull(RsTemp.Rows(0)!oficio) Then CodigoEmpR1 = RsTemp.Rows(0)!oficio
        End If
        Exit Function
errores:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Returns MEC when the abonado's first meter with tipoaparato 1 and claseaparato 1 has AD
    ''' equal to "A"; otherwise, including when there is no such meter, it returns SMT.
    ''' </summary>
    Private Function Equipo(ByVal Cliente) As String
        On Error GoTo errores
        Dim TomarDatos As New SqlClient.SqlCommand("select * from contadores where Empresa = " & CodigoEmpresa & " and tipoaparato=1 and claseaparato=1 and abonado=@abonado", db)
        TomarDatos.Parameters.AddWithValue("@abonado", Cliente)
        Dim tomaD As New SqlClient.SqlDataAdapter(TomarDatos)
        Dim RsTemp As New DataTable
        tomaD.Fill(RsTemp)
        Equipo = "SMT"
        If RsTemp.Rows.Count Then
            If Not IsDBNull(RsTemp.Rows(0)!AD) Then
                If RsTemp.Rows(0)!AD = "A" Then Equipo = "MEC"
            End If
        End If
        Exit Function
errores:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Splits a 5-character code into a 2-character province and a 3-character municipality, looks
    ''' up DC in MunicipiosINE, and returns municipality plus DC. For example, 28079 with a DC of 6
    ''' gives 0796, which fits the 4-character municipio column.
    ''' </summary>
    Private Function getMunicipioINE(ByVal municipio As String) As String
        On Error GoTo errores
        If municipio = "" Then Return ""
        Dim provincia As String = ""
        Dim mun_muni As String = ""
        ' A code of any other length leaves both parts empty, and the lookup then runs with empty
        ' strings.
        If municipio.Length = 5 Then
            provincia = municipio.Substring(0, 2)
            mun_muni = municipio.Substring(2, 3)
        End If
        Dim TomarDatos As New SqlClient.SqlCommand("select DC from MunicipiosINE where Provincia=@provincia and Municipio = @municipio", db)
        TomarDatos.Parameters.Add("@provincia", SqlDbType.NVarChar).Value = provincia
        TomarDatos.Parameters.Add("@municipio", SqlDbType.NVarChar).Value = mun_muni
        Dim tomaD As New SqlClient.SqlDataAdapter(TomarDatos)
        Dim RsTemp As New DataTable
        tomaD.Fill(RsTemp)
        If RsTemp.Rows.Count Then
            Return mun_muni & RsTemp.Rows(0)("DC").ToString
        Else
            ' When no DC row is found, the result is an empty string, so the municipality field
            ' prints blank.
            getMunicipioINE = ""
        End If
        Exit Function
errores:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Composes a code as I310 followed by three computed characters and a final 0; each position
    ''' is chosen separately below.
    ''' </summary>
    Private Function getCINI(ByVal alquiler As String, ByVal potencia As String, ByVal tarifa As String, ByVal hostname As String, ByVal fases As String, ByVal Acfactura As String, ByVal AD As String, ByVal Marca As String, ByVal Telefono As String) As String

        On Error GoTo errores

        Dim cini1 As String = ""
        Dim cini2 As String = ""
        Dim cini3 As String = ""
        ' The first character is 1 when alquiler holds anything other than empty or "0", and 2
        ' otherwise.
        If alquiler <> "" And alquiler <> "0" Then
            cini1 = "1"
        Else
            cini1 = "2"
        End If

        Dim potencia_ As Double
        ' An empty power counts as 0, which sends it to the lowest power bands below.
        If potencia <> "" Then
            potencia_ = Double.Parse(potencia)
        Else
            potencia_ = 0
        End If

        ' For the listed database names, the second character depends on the meter brand and phone
        ' instead of on power: ENEL gives 3, a phone number gives 2, and otherwise 1.
        If nombreBD = "SLFD" Or nombreBD = "DEEBSAD" Or nombreBD = "HFLD" Or nombreBD = "HECD" Or nombreBD = "JAFRED" Then

            If Marca.ToString.Contains("ENEL") Then
                cini2 = 3
            Else
                If Telefono.ToString <> "" Then
                    cini2 = 2
                Else
                    cini2 = 1
                End If
            End If
        Else
            ' Elsewhere, a power of 450 or more gives 2 whatever the hostname; below that, an
            ' empty hostname gives 1 and any hostname gives 3.
            If potencia_ >= 450 Then
                cini2 = "2"
            Else
                If hostname = "" Then
                    cini2 = "1"
                Else
                    cini2 = "3"
                End If
            End If
        End If

        ' An AD of empty or D picks the third character by tariff and power. Removing dots and A's
        ' turns 6.2A into 62, which gives K; otherwise the bands are 450 and up L, 50 and up M, 15
        ' and up O, and below 15 Q for three phases or P.
        If AD.ToString = "" Or AD.ToString = "D" Then
            If tarifa.ToUpper.Replace(".", "").Replace("A", "") = "62" Then
                cini3 = "K"
            Else
                If potencia_ >= 450 Then
                    cini3 = "L"
                ElseIf potencia_ >= 50 Then
                    cini3 = "M"
                ElseIf potencia_ >= 15 Then
                    cini3 = "O"
                Else
                    If fases.ToString = "3" Then
                        cini3 = "Q"
                    Else
                        cini3 = "P"
                    End If
                End If
            End If
        Else
            ' For other AD values the third character comes from Acfactura: 0 or 1 gives B or C,
            ' and 2 gives D or E, by phase count; 3 gives F. Any other value leaves it empty, so
            ' the code is one character shorter.
            If Acfactura.ToString = 0 Or Acfactura.ToString = 1 Then
                If fases.ToString = "3" Then
                    cini3 = "B"
                Else
                    cini3 = "C"
                End If
            ElseIf Acfactura.ToString = 2 Then
                If fases.ToString = "3" Then
                    cini3 = "D"
                Else
                    cini3 = "E"
                End If
            ElseIf Acfactura.ToString = 3 Then
                cini3 = "F"
            End If
        End If
        ' Worked case outside the listed databases: alquiler 1, potencia 20, empty hostname, empty
        ' AD and tarifa 2.0A give 1, 1 and O, so the result is I31011O0.
        getCINI = "I310" & cini1 & cini2 & cini3 & "0"
        Exit Function
errores:
        MsgBox(Err.Description)
        Resume Next
    End Function

#End Region

#End Region

End Class
