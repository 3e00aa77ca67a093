' Two exports run the same path: read rows for the company in Datos.CodigoEmpresa over the
' connection db, drop and recreate a work table (nombretabla11 or nombretabla12), build rows in
' memory with that table's column layout, and write one semicolon-separated text line per row to a
' file under Datos.AppPath(True). Each file name carries the code from CodigoEmpR1 and the
' previous calendar year. Neither method depends on the other having run, since each recreates its
' own table. Every outcome, including any exception, is reported to the user through a message
' box.
Imports System.Data.SqlClient
Imports System.IO
Partial Public Class frmGenerar42015
    Inherits System.Windows.Forms.Form

#Region "Formulario 11 y 12 Activos Generador"

    ''' <summary>
    ''' Builds form 11 with one line per record in Centros for the current company, deriving node,
    ''' CINI, INE codes, rated power, output counts and ownership from the joined row.
    ''' </summary>
    Private Sub Formulario11()
        Try
            Dim cmd As SqlClient.SqlCommand
            Dim da As SqlClient.SqlDataAdapter
            Dim dt As DataTable
            ' Used both as the COD_DIS value of every row and in the output file name.
            Dim codigoEmpresaR1 = CodigoEmpR1(Datos.CodigoEmpresa)


            ' The LEFT JOINs keep centres with no matching province or city; their CiudadINE and
            ' CodigoProvinciaINE come back null and later fall through the length checks.
            Dim query = "Select Centros.*, Ciudades.CodigoINE As CiudadINE, Tablaprovincias.CodigoINE As CodigoProvinciaINE "
            query += " FROM Centros "
            query += " LEFT JOIN Tablaprovincias On Centros.ProvinciaINE = Tablaprovincias.[prov-cod] And Centros.Empresa = Tablaprovincias.[prov-emp] "
            query += " LEFT JOIN Ciudades On Centros.Empresa = Ciudades.empresa And Centros.MunicipioINE = Ciudades.codigo "
            query += " where Centros.Empresa=@empresa"
            cmd = New SqlClient.SqlCommand(query, db)
            cmd.Parameters.AddWithValue("@empresa", Datos.CodigoEmpresa)
            da = New SqlClient.SqlDataAdapter(cmd)
            dt = New DataTable
            da.Fill(dt)
            ' With no centres, the method stops before touching the work table or the file.
            If dt.Rows.Count = 0 Then
                MsgBox("Formulario 11 - No hay datos para procesar Fichero.", vbExclamation)
                Exit Sub
            End If
            Dim cmd2 As SqlClient.SqlCommand
            cmd2 = New SqlClient.SqlCommand("Drop table " & nombretabla11 & "", db)
            ' The DROP has its own empty Catch so that a missing table, as on a first run, does
            ' not abort the export; the CREATE below then always starts from an empty table.
            Try
                cmd2.ExecuteNonQuery()
            Catch

            End Try

            cmd2.CommandText = "CREATE TABLE " & nombretabla11 & " (nudo nvarchar(20), ct nvarchar(20), cini nvarchar(8),x float, y float,z float, municipio nvarchar(5),  provincia nvarchar(2), tension nvarchar(12), tipo nvarchar(1), potencia float, energia float, picoActiva float, picoReactiva float, salidasUtilizadas int, salidasMaximas int,  COD_DIS nvarchar(6), porcentaje float, perteneceCompañia nvarchar(1), año int, maquinas int)"
            cmd2.ExecuteNonQuery()

            ' The table was just created, so this SELECT returns no rows and only gives dtordenes
            ' the columns declared in the CREATE, which NewRow then uses.
            Dim cmordenes As New SqlClient.SqlCommand("Select * from " & nombretabla11 & "", db)
            Dim daordenes As New SqlClient.SqlDataAdapter(cmordenes)
            Dim dtordenes As New DataTable
            daordenes.Fill(dtordenes)
            Dim cb2 = New SqlClient.SqlCommandBuilder(daordenes)
            For Each r As DataRow In dt.Rows
                Dim registro = dtordenes.NewRow
                ' A centre without its own node code uses its centre code as the node.
                If r("Nudo") Is System.DBNull.Value Then
                    registro("nudo") = r("CodCentro")
                Else
                    registro("nudo") = r("Nudo")
                End If
                registro("ct") = r("CodCentro")
                registro("cini") = getCINIFrm11(r("Potencia").ToString, r("TipoInstalacion").ToString, r("Tension").ToString)
                registro("x") = r("Longitud")
                registro("y") = r("Latitud")
                registro("z") = r("Altitud")

                ' A 5-character city code is passed whole and a 6-character one is cut to its
                ' first 5 (for example "123456" becomes "12345"); any other length leaves
                ' municipio null, which is written as an empty field.
                If r("CiudadINE").ToString.Length = 5 Then
                    registro("municipio") = getMunicipioINE(r("CiudadINE").ToString)
                ElseIf r("CiudadINE").ToString.Length = 6 Then
                    registro("municipio") = getMunicipioINE(r("CiudadINE").ToString.Substring(0, 5))
                End If


                ' Only a 5-character province code is used, and only its first two characters;
                ' otherwise provincia stays null.
                If r("CodigoProvinciaINE").ToString.Length = 5 Then
                    registro("provincia") = r("CodigoProvinciaINE").ToString.Substring(0, 2)
                End If
                ' An empty high-side voltage is stored as DBNull so that the writer emits an empty
                ' field for it.
                registro("tension") = IIf(r("TensionLadoAlta").ToString <> "", r("TensionLadoAlta"), DBNull.Value)
                registro("tipo") = r("TipoInstalacion").ToString

                ' Installed power wins; the nominal Potencia is only the fallback when
                ' PotenciaInstalada is null.
                If r("PotenciaInstalada") Is System.DBNull.Value Then
                    registro("potencia") = r("Potencia")
                Else
                    registro("potencia") = r("PotenciaInstalada")
                End If

                registro("salidasUtilizadas") = r("NumeroSalidas")
                ' Because the branches are tested in order, a count is rounded up to 4, 8, 12 or
                ' 16, with boundary values kept: 3 gives 4, 8 gives 8, 13 gives 16; a negative
                ' count or one above 16, such as 20, is copied unchanged, and null stays null.
                If r("NumeroSalidas") Is System.DBNull.Value Then
                    registro("salidasMaximas") = r("NumeroSalidas")
                Else
                    If r("NumeroSalidas") >= 0 And r("NumeroSalidas") <= 4 Then
                        registro("salidasMaximas") = 4
                    ElseIf r("NumeroSalidas") >= 4 And r("NumeroSalidas") <= 8 Then
                        registro("salidasMaximas") = 8
                    ElseIf r("NumeroSalidas") >= 8 And r("NumeroSalidas") <= 12 Then
                        registro("salidasMaximas") = 12
                    ElseIf r("NumeroSalidas") >= 12 And r("NumeroSalidas") <= 16 Then
                        registro("salidasMaximas") = 16
                    Else
                        registro("salidasMaximas") = r("NumeroSalidas")
                    End If
                End If

                registro("COD_DIS") = codigoEmpresaR1

                ' A non-empty owner that equals 1 marks the centre as the company's; any other
                ' value marks it as not owned and also overrides COD_DIS with "0". An empty owner
                ' leaves perteneceCompañia null, which the writer turns into "1".
                If r("Propietario").ToString <> "" Then
                    If r("Propietario").ToString = 1 Then
                        registro("perteneceCompañia") = "1"
                    Else
                        registro("perteneceCompañia") = "0"
                        registro("COD_DIS") = "0"
                    End If
                Else
                End If

                ' porcentaje is kept in the table but is not one of the fields written to the
                ' file.
                registro("porcentaje") = r("Propiedad")

                ' The reporting year is the calendar year before the current date, the same value
                ' used in the file name.
                registro("año") = Now.Year - 1


                ' The GIS transformer count is used only when it parses to a positive integer;
                ' empty, non-numeric or zero values fall back to the Transformadores column.
                Dim _num As Integer = 0
                If r("GISTransformadores").ToString <> "" Then
                    Integer.TryParse(r("GISTransformadores"), _num)
                End If

                If _num > 0 Then
                    registro("maquinas") = _num
                Else

                    registro("maquinas") = r("Transformadores")
                End If


                dtordenes.Rows.Add(registro)
            Next

            ' Passing False overwrites any earlier file with the same name; the Using block closes
            ' the writer even when an exception leaves the loop.
            Using sw As New StreamWriter(Datos.AppPath(True) & "\CIR4_2015_11_" & codigoEmpresaR1 & "_" & Now.Year - 1 & ".txt", False)
            ' Each row becomes 20 fields, each followed by ";" except the year, which ends the
            ' line; maquinas is written before año, unlike the table's column order.
            For Each fila As DataRow In dtordenes.Rows
                ' Escribimos las lineas
                sw.Write(IIf(fila("nudo").ToString <> "", fila("nudo").ToString, "") & ";")
                sw.Write(IIf(fila("ct").ToString <> "", fila("ct").ToString, "") & ";")
                sw.Write(IIf(fila("cini").ToString <> "", fila("cini").ToString, "") & ";")

                ' The outer check is needed because IIf evaluates both of its arguments, so
                ' without it RoundSys and Format would also run on a null coordinate; present
                ' values are printed with three decimals.
                If fila("x").ToString <> "" Then
                    sw.Write(IIf(fila("x").ToString <> "" Or fila("x") = 0, Format(RoundSys(fila("x"), 0), "0.000"), "") & ";")
                Else
                    sw.Write(";")
                End If

                If fila("y").ToString <> "" Then
                    sw.Write(IIf(fila("y").ToString <> "" Or fila("y") = 0, Format(RoundSys(fila("y"), 0), "0.000"), "") & ";")
                Else
                    sw.Write(";")
                End If

                If fila("z").ToString <> "" Then
                    sw.Write(IIf(fila("z").ToString <> "" Or fila("z") = 0, Format(RoundSys(fila("z"), 0), "0.000"), "") & ";")
                Else
                    sw.Write(";")
                End If

                sw.Write(IIf(fila("municipio").ToString <> "", fila("municipio").ToString, "") & ";")
                sw.Write(IIf(fila("provincia").ToString <> "", fila("provincia").ToString, "") & ";")

                ' Double.Parse reads the stored voltage text with the current culture before it is
                ' formatted with three decimals.
                If fila("tension").ToString <> "" Then
                    sw.Write(IIf(fila("tension").ToString <> "", Format(Double.Parse(fila("tension")), "0.000"), "") & ";")
                Else
                    sw.Write(";")
                End If

                ' An empty installation type is written as "C".
                sw.Write(IIf(fila("tipo").ToString <> "", fila("tipo").ToString, "C") & ";")

                If fila("potencia").ToString <> "" Then
                    sw.Write(IIf(fila("potencia").ToString <> "", Format(Double.Parse(fila("potencia")), "0.000"), "") & ";")
                Else
                    sw.Write(";")
                End If

                ' energia, picoActiva and picoReactiva are never assigned in the row-building
                ' loop, so these three fields are always written empty.
                If fila("energia").ToString <> "" Then
                    sw.Write(IIf(fila("energia").ToString <> "", Format(Double.Parse(fila("energia")), "0.000"), "") & ";")
                Else
                    sw.Write(";")
                End If


                If fila("picoActiva").ToString <> "" Then
                    sw.Write(IIf(fila("picoActiva").ToString <> "", Format(Double.Parse(fila("picoActiva")), "0.000"), "") & ";")
                Else
                    sw.Write(";")
                End If


                If fila("picoReactiva").ToString <> "" Then
                    sw.Write(IIf(fila("picoReactiva").ToString <> "", Format(Double.Parse(fila("picoReactiva")), "0.000"), "") & ";")
                Else
                    sw.Write(";")
                End If


                sw.Write(IIf(fila("salidasUtilizadas").ToString <> "", fila("salidasUtilizadas").ToString, "") & ";")
                sw.Write(IIf(fila("salidasMaximas").ToString <> "", fila("salidasMaximas").ToString, "") & ";")
                sw.Write(IIf(fila("COD_DIS").ToString <> "", fila("COD_DIS").ToString, "") & ";")

                ' Rows whose owner was empty are written as belonging to the company, "1".
                sw.Write(IIf(fila("perteneceCompañia").ToString <> "", fila("perteneceCompañia").ToString, "1") & ";")
                sw.Write(IIf(fila("maquinas").ToString <> "", fila("maquinas").ToString, "") & ";")
                sw.Write(IIf(fila("año").ToString <> "", fila("año").ToString, "") & vbNewLine)

            Next
            End Using
            ' Reached only after every line has been written and the file closed.
            MessageBox.Show("Formulario 11 - Fichero creado correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            ' Any failure in the query, the table commands, parsing or writing ends the export
            ' here, and only the exception message is shown.
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Builds form 12 with one line per installed transformer in TransformadoresBajaMedia, taking
    ''' node and CINI from the transformer's centre.
    ''' </summary>
    Private Sub Formulario12()
        Try
            Dim cmd As SqlClient.SqlCommand
            Dim da As SqlClient.SqlDataAdapter
            Dim dt As DataTable

            Dim codigoEmpresaR1 = CodigoEmpR1(Datos.CodigoEmpresa)

            ' Only transformers with Estado 'I' are read; the LEFT JOINs keep a transformer whose
            ' centre or power code has no match, and those joined columns then come back null.
            Dim query = "Select centros.nudo, centros.Potencia, centros.Tension, centros.TipoInstalacion, t.Centro, '' as CINI, t.CodigoInterno as maquina, "
            query += "p.Potencia as potenciaTrafo, t.Titularidad "
            query += " from TransformadoresBajaMedia t "
            query += " left join centros on t.Empresa=centros.empresa and t.Centro = centros.codcentro "
            query += " left join InstalacionesPotencias p on t.Empresa=p.Empresa and t.Potencia=p.Codigo "
            query += " where t.empresa= @empresa and t.Estado = 'I' "
            cmd = New SqlClient.SqlCommand(query, db)
            cmd.Parameters.AddWithValue("@empresa", Datos.CodigoEmpresa)
            da = New SqlClient.SqlDataAdapter(cmd)
            dt = New DataTable
            da.Fill(dt)


            If dt.Rows.Count = 0 Then
                MsgBox("Formulario 12 - No hay datos para procesar Fichero.", vbExclamation)
                Exit Sub
            End If

            Dim cmd2 As SqlClient.SqlCommand
            ' As in form 11, a failed DROP is ignored so that the CREATE that follows always runs.
            cmd2 = New SqlClient.SqlCommand("Drop table " & nombretabla12 & "", db)
            Try
                cmd2.ExecuteNonQuery()
            Catch

            End Try

            cmd2.CommandText = "CREATE TABLE " & nombretabla12 & " (nudo nvarchar(20), ct nvarchar(20), cini nvarchar(8),maquina nvarchar(20),  tension nvarchar(12), tipo nvarchar(1), potencia float, perdidasvacio float, perdidascortocircuito float, propiedad nvarchar(1), año int)"
            cmd2.ExecuteNonQuery()

            ' Returns no rows and only provides the column layout for NewRow.
            Dim cmordenes As New SqlClient.SqlCommand("Select * from " & nombretabla12 & "", db)
            Dim daordenes As New SqlClient.SqlDataAdapter(cmordenes)
            Dim dtordenes As New DataTable
            daordenes.Fill(dtordenes)

            Dim cb = New SqlClient.SqlCommandBuilder(daordenes)
            For Each r As DataRow In dt.Rows
                Dim registro = dtordenes.NewRow
                ' The node falls back to the transformer's own Centro, so a transformer still gets
                ' a node when its centre is missing from centros.
                If r("Nudo") Is System.DBNull.Value Then
                    registro("nudo") = r("Centro")
                Else
                    registro("nudo") = r("Nudo")
                End If
                registro("ct") = r("Centro")
                ' CINI is derived from the centre's power, type and voltage with the same function
                ' as form 11, so all transformers in one centre share the same value.
                registro("cini") = getCINIFrm11(r("Potencia").ToString, r("TipoInstalacion").ToString, r("Tension").ToString)
                registro("maquina") = r("maquina").ToString
                ' Power comes from the InstalacionesPotencias match; with no match it stays null
                ' and the field is written empty.
                If r("potenciaTrafo").ToString <> "" Then
                    registro("potencia") = r("potenciaTrafo")
                Else
                    registro("potencia") = DBNull.Value
                End If

                ' Both loss values are always null, so their fields are always written empty.
                registro("perdidasvacio") = DBNull.Value
                registro("perdidascortocircuito") = DBNull.Value

                ' Titularidad "P" maps to "1", any other non-empty value to "0", and an empty
                ' value to "1".
                If r("Titularidad").ToString <> "" Then
                    If r("Titularidad").ToString = "P" Then
                        registro("propiedad") = "1"
                    Else
                        registro("propiedad") = "0"
                    End If
                Else
                    registro("propiedad") = "1"
                End If

                registro("año") = Now.Year - 1


                dtordenes.Rows.Add(registro)
            Next

            ' Overwrites any earlier file of the same name; unlike form 11, the writer is closed
            ' only by the explicit Close after the loop.
            Dim sw As New StreamWriter(Datos.AppPath(True) & "\CIR4_2015_12_" & codigoEmpresaR1 & "_" & Now.Year - 1 & ".txt", False)
            ' Each row becomes 9 fields; the tension and tipo columns exist in the table but are
            ' neither filled nor written.
            For Each fila As DataRow In dtordenes.Rows
                ' Escribimos las lineas
                sw.Write(IIf(fila("nudo").ToString <> "", fila("nudo").ToString, "") & ";")
                sw.Write(IIf(fila("ct").ToString <> "", fila("ct").ToString, "") & ";")
                sw.Write(IIf(fila("cini").ToString <> "", fila("cini").ToString, "") & ";")
                sw.Write(IIf(fila("maquina").ToString <> "", fila("maquina").ToString, "") & ";")

                ' As in form 11, the outer If keeps the eagerly evaluated IIf from running
                ' Double.Parse on a null power.
                If fila("potencia").ToString <> "" Then
                    sw.Write(IIf(fila("potencia").ToString <> "", Format(Double.Parse(fila("potencia")), "0.000"), "") & ";")
                Else
                    sw.Write(";")
                End If

                If fila("perdidasvacio").ToString <> "" Then
                    sw.Write(IIf(fila("perdidasvacio").ToString <> "", Format(Double.Parse(fila("perdidasvacio")), "0.000"), "") & ";")
                Else
                    sw.Write(";")
                End If

                If fila("perdidascortocircuito").ToString <> "" Then
                    sw.Write(IIf(fila("perdidascortocircuito").ToString <> "", Format(Double.Parse(fila("perdidascortocircuito")), "0.000"), "") & ";")
                Else
                    sw.Write(";")
                End If

                sw.Write(IIf(fila("propiedad").ToString <> "", fila("propiedad").ToString, "") & ";")
                sw.Write(IIf(fila("año").ToString <> "", fila("año").ToString, "") & vbNewLine)

            Next

            ' Close flushes the buffered text, so the file is complete only after this call.
            sw.Close()
            MessageBox.Show("Formulario 12 - Fichero creado correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            ' Any exception ends the export with only its message shown.
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub


#End Region

End Class
