' Builds a semicolon-separated text file of generation meters for the current company, reporting
' energy for the previous calendar year. FormularioA2 reads the meters with their city, province,
' voltage and generation CAU, and rebuilds a work table named by nombretabla2 to get a row schema.
' It then fills one row per meter with a derived node, voltage and self-consumption energy, and
' writes each row as one line to a file under Datos.AppPath. It relies on Datos.db,
' Datos.CodigoEmpresa and the form members CodigoEmpR1, nombretabla2, zonaCalidad and
' getMunicipioINE, and any exception ends the run with a message box showing its text.
Partial Public Class frmGenerar82022
    Inherits System.Windows.Forms.Form

#Region "Formulario A2"
    Private Sub FormularioA2()
        Try
            ' The company code is resolved once up front and is used only to build the output file
            ' name.
            Dim empresaCNMCR1 As String = Me.CodigoEmpR1(Datos.CodigoEmpresa)

            ' The inner join to ContadoresGeneracionCAU drops meters with no CAU row, and a meter
            ' with several CAU rows yields one output line per CAU. The left joins keep meters
            ' whose city, province or voltage code has no match, leaving Municipio, CodigoINE or
            ' TensionDesc null.
            Dim ComandoLecturas As New SqlClient.SqlCommand("select ContadoresGeneracion.*,Ciudades.CodigoINE as Municipio,Tablaprovincias.CodigoINE " & _
                ",ten.DESCRIPCION as TensionDesc,ContadoresGeneracionCAU.Cau as CAUGener " & _
                " from contadoresgeneracion left JOIN  Ciudades ON contadoresgeneracion.Ciudad = Ciudades.codigo AND contadoresgeneracion.empresa = Ciudades.empresa " & _
                " left JOIN tablaprovincias ON contadoresgeneracion.empresa=tablaprovincias.[prov-emp] AND contadoresgeneracion.provincia=tablaprovincias.[prov-cod] " & _
                " inner join ContadoresGeneracionCAU on ContadoresGeneracion.numero=ContadoresGeneracionCau.numero " & _
                " left join TENSIONSUMINISTRO ten on ten.Empresa = contadoresgeneracion.empresa and ten.CODIGO = contadoresgeneracion.tension " & _
                " where contadoresgeneracion.empresa=@empresa  ", Datos.db)
            ComandoLecturas.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            ' A CommandTimeout of 0 removes the time limit; the other commands here set it the
            ' same way.
            ComandoLecturas.CommandTimeout = 0
            Dim AdaptadorLecturas As New SqlClient.SqlDataAdapter(ComandoLecturas)

            Dim TablaLecturas As New DataTable
            AdaptadorLecturas.Fill(TablaLecturas)

            ' Returning here, before the drop and create, leaves any existing work table untouched
            ' when the company has no meters.
            If TablaLecturas.Rows.Count = 0 Then
                MsgBox("Formulario A 2 - No hay datos para procesar Fichero.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' The drop runs with its error swallowed, so the CREATE below works whether or not the
            ' table already exists.
            Dim Comando As New SqlClient.SqlCommand("Drop table " + Me.nombretabla2 + "", Datos.db)
            Comando.CommandTimeout = 0
            Try
                Comando.ExecuteNonQuery()
            Catch

            End Try

            ' These column names must match the names used when filling NuevaFila and when writing
            ' the file. The file's field order comes from the write loop, not from this column
            ' order.
            Comando.CommandText = "CREATE TABLE " + Me.nombretabla2 + " (nudo nvarchar(20),x float, y float,z float, cil nvarchar(25),cini nvarchar(50), municipio nvarchar(5)," & _
                " provincia nvarchar(2), calidad nvarchar(2), conexion nvarchar(1), tension nvarchar(12), potinstalada float," & _
                "EnergiaActivaProducida float,EnergiaActivaConsumida float,EnergiaReactivaProducida float," & _
                "EnergiaReactivaConsumida float,Autoconsumo int,Cau nvarchar(30),CupsSA nvarchar(30))"
            Comando.ExecuteNonQuery()

            Dim Comando2 As New SqlClient.SqlCommand("Select * from " + Me.nombretabla2 + "", Datos.db)
            Comando2.CommandTimeout = 0
            Dim Adaptador As New SqlClient.SqlDataAdapter(Comando2)
            Dim Tabla As New DataTable

            ' Filling from the freshly created, empty table gives Tabla the column schema, so
            ' Tabla.NewRow produces rows with these columns.
            Adaptador.Fill(Tabla)

            Dim GeneradorComandos As New SqlClient.SqlCommandBuilder(Adaptador)

            For Each Fila As DataRow In TablaLecturas.Rows
                Dim NuevaFila As DataRow = Tabla.NewRow

                ' The node defaults to an empty string, which is kept when the CAU lookup below
                ' finds no subscriber.
                NuevaFila("nudo") = ""

                If Fila("CAUGener").ToString <> "" Then

                    ' This finds the subscribers sharing the meter's generation CAU, ordered by
                    ' condabo. Only the first row is used.
                    Dim ComandoSum As New SqlClient.SqlCommand("SELECT  Centros.CodCentro,Centros.Nudo " & _
                                                                " FROM abonados inner join centros on abonados.empresa = centros.empresa and abonados.centrotransformacion = centros.codcentro " & _
                                                                " inner join AbonadosCau on Abonados.codabonado=Abonadoscau.codabonado " & _
                                                                " WHERE abonados.Empresa=@empresa  and  abonadoscau.cau=@cau order by condabo", Datos.db)
                    ComandoSum.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                    ComandoSum.Parameters.AddWithValue("@cau", Fila("cauGener").ToString)
                    ComandoSum.CommandTimeout = 0
                    Dim AdaptadorSum As New SqlClient.SqlDataAdapter(ComandoSum)
                    Dim TablaSum As New DataTable

                    AdaptadorSum.Fill(TablaSum)
                    If TablaSum.Rows.Count > 0 Then
                        ' The transformer centre's Nudo is preferred. When it is null, the centre
                        ' code is used instead.
                        If TablaSum.Rows(0)("Nudo") Is DBNull.Value Then
                            NuevaFila("nudo") = TablaSum.Rows(0)("CodCentro")
                        Else
                            NuevaFila("nudo") = TablaSum.Rows(0)("Nudo")
                        End If
                    End If

                Else

                    ' Without a generation CAU, the node is the first 20 characters of the CUPS. A
                    ' CUPS shorter than 20 characters is kept whole.
                    NuevaFila("nudo") = Fila("CUPS").ToString.Substring(0, Math.Min(20, Fila("CUPS").ToString.Length))

                End If

                ' Coordinates are copied raw; nulls stay null here and are written as 0 by the
                ' output loop.
                NuevaFila("x") = Fila("x")
                NuevaFila("y") = Fila("y")
                NuevaFila("z") = Fila("z")

                NuevaFila("cil") = Fila("cil")
                NuevaFila("cini") = Fila("cini")

                ' A 5-character INE code is passed as is, and a 6-character one is cut to its
                ' first five characters (for example "123456" becomes "12345"). Any other length
                ' leaves municipio null, which is written as an empty field.
                If Fila("Municipio").ToString.Length = 5 Then
                    NuevaFila("municipio") = Me.getMunicipioINE(Fila("Municipio").ToString)
                ElseIf Fila("Municipio").ToString.Length = 6 Then
                    NuevaFila("municipio") = Me.getMunicipioINE(Fila("Municipio").ToString.Substring(0, 5))
                End If

                ' The province is the first two characters of the province INE code. A shorter
                ' code leaves the column null.
                If Fila("CodigoIne").ToString.Length >= 2 Then
                    NuevaFila("provincia") = Fila("CodigoINE").ToString.Substring(0, 2)
                End If

                ' Every row gets the same form-level zonaCalidad and the fixed connection type
                ' "A".
                NuevaFila("calidad") = Me.zonaCalidad

                NuevaFila("conexion") = "A"

                Dim tension As String = ""
                If Fila("TensionDesc").ToString <> "" Then
                    ' For a description containing "X", the last three characters are taken and
                    ' read as a number divided by 1000. For example, "3X400" gives "400" and then
                    ' "0.400". A description with an X but fewer than three characters makes
                    ' Substring throw, which the outer Catch reports.
                    If Fila("TensionDesc").ToString.ToUpper.Contains("X") Then
                        Dim posX As Integer = Fila("TensionDesc").ToString.Length
                        tension = Fila("TensionDesc").ToString.Substring(posX - 3, 3)
                        Dim aux As Double
                        ' When the three characters are not numeric, the raw text is kept, and the
                        ' write loop turns it into 0.
                        If Double.TryParse(tension, aux) Then
                            tension = FormatNumber(aux / 1000, 3)
                        End If
                    Else
                        ' Without an "X", a description of one or two characters is used whole,
                        ' and a longer one is cut to its last three characters. For example, "20"
                        ' becomes 0.020 and "230" becomes 0.230.
                        tension = Fila("TensionDesc")
                        If tension.Length > 2 Then
                            Dim posX As Integer = Fila("TensionDesc").ToString.Length
                            tension = Fila("TensionDesc").ToString.Substring(posX - 3, 3)
                        End If
                        Dim aux As Double
                        If Double.TryParse(tension, aux) Then
                            tension = FormatNumber(aux / 1000, 3)
                        End If
                    End If
                End If
                ' An empty voltage is stored as null rather than as an empty string.
                NuevaFila("tension") = IIf(tension <> "", tension, DBNull.Value)

                ' An empty installed power leaves the column null, which the write loop outputs as
                ' 0.
                If Fila("PotenciaInstalada").ToString <> "" Then
                    NuevaFila("PotInstalada") = Fila("PotenciaInstalada").ToString
                End If

                ' The meter's own cau column, separate from CAUGener, marks self-consumption. This
                ' query sums the six net-generation periods of all readings, for subscribers with
                ' that CAU, whose reading date falls in the previous calendar year.
                If Fila("cau").ToString <> "" Then
                    Dim ComandoLecturas2 As New SqlClient.SqlCommand("SELECT  sum(isnull(lecturas.GenNetaP1,0)+isnull(lecturas.GenNetaP2,0)+isnull(lecturas.GenNetaP3,0)+isnull(lecturas.GenNetaP4,0)+isnull(lecturas.GenNetaP5,0)+isnull(lecturas.GenNetaP6,0)) as Generada " & _
                                                                " FROM lecturas inner join abonados on lecturas.empresa=abonados.empresa and lecturas.codabonado=abonados.codabonado " & _
                                                                " inner join AbonadosCau on Abonados.codabonado=Abonadoscau.codabonado " & _
                                                                " WHERE lecturas.Empresa=@empresa  and year(lecturas.fechalectura)=" & Now.Year - 1 & " and abonadoscau.cau=@cau ", Datos.db)
                    ComandoLecturas2.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                    ComandoLecturas2.Parameters.AddWithValue("@cau", Fila("cau").ToString)
                    ComandoLecturas2.CommandTimeout = 0
                    Dim AdaptadorLecturas2 As New SqlClient.SqlDataAdapter(ComandoLecturas2)
                    Dim TablaLecturas2 As New DataTable

                    AdaptadorLecturas2.Fill(TablaLecturas2)

                    NuevaFila("Autoconsumo") = 1

                    If TablaLecturas2.Rows.Count = 0 Then
                        ' If a self-consumption installation has no readings for last year, its
                        ' generated energy is reported as 0.
                        NuevaFila("EnergiaActivaProducida") = 0
                    Else
                        ' An ungrouped SUM always returns one row, so when there are no matching
                        ' readings, Generada is DBNull and the write loop prints 0.
                        NuevaFila("EnergiaActivaProducida") = TablaLecturas2.Rows(0)("Generada")
                    End If


                    ' This is the same query shape as the generation sum, adding the six
                    ' active-consumption periods for the same CAU and year.
                    ComandoLecturas2 = New SqlClient.SqlCommand("SELECT   sum(isnull(lecturas.P1ActivaConsumo,0)+isnull(lecturas.P2ActivaConsumo,0)+isnull(lecturas.P3ActivaConsumo,0)+isnull(lecturas.P4ActivaConsumo,0)+isnull(lecturas.P5ActivaConsumo,0)+isnull(lecturas.P6ActivaConsumo,0)) as Consumida " & _
                                                                " FROM lecturas inner join abonados on lecturas.empresa=abonados.empresa and lecturas.codabonado=abonados.codabonado " & _
                                                                " inner join AbonadosCau on Abonados.codabonado=Abonadoscau.codabonado " & _
                                                                " WHERE lecturas.Empresa=@empresa  and year(lecturas.fechalectura)=" & Now.Year - 1 & " and abonadoscau.cau=@cau ", Datos.db)
                    ComandoLecturas2.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                    ComandoLecturas2.Parameters.AddWithValue("@cau", Fila("cau").ToString)
                    ComandoLecturas2.CommandTimeout = 0
                    AdaptadorLecturas2 = New SqlClient.SqlDataAdapter(ComandoLecturas2)
                    Dim TablaLecturas3 As New DataTable

                    AdaptadorLecturas2.Fill(TablaLecturas3)
                    If TablaLecturas3.Rows.Count = 0 Then
                        NuevaFila("EnergiaActivaConsumida") = 0
                    Else
                        ' As with generation, no matching readings give a DBNull Consumida, which
                        ' is written as 0.
                        NuevaFila("EnergiaActivaConsumida") = TablaLecturas3.Rows(0)("Consumida")
                    End If
                Else
                    ' Meters without a cau get the flag 0 and zero active energy in both
                    ' directions.
                    NuevaFila("Autoconsumo") = 0
                    NuevaFila("EnergiaActivaProducida") = 0
                    NuevaFila("EnergiaActivaConsumida") = 0
                End If

                ' Reactive energy is not computed and is always reported as zero.
                NuevaFila("EnergiaReactivaProducida") = 0

                NuevaFila("EnergiaReactivaConsumida") = 0

                ' A null cau becomes an empty string here.
                NuevaFila("Cau") = Fila("cau").ToString

                NuevaFila("CupsSA") = ""

                ' Rows are added only to the in-memory Tabla, and the file below is written from
                ' it.
                Tabla.Rows.Add(NuevaFila)

            Next

            ' The file name is a fixed prefix, the company code and the previous year's number.
            ' Passing False overwrites any earlier file with the same name.
            Dim Fichero As New IO.StreamWriter(Datos.AppPath(True) + "\" + "CIR8_2021_A2_" + empresaCNMCR1 + "_" + (Now.Year - 1).ToString + ".txt", False)

            ' Each row becomes one line of 19 fields: node, x, y, z, cil, cini, municipio,
            ' provincia, calidad, conexion, tension, potinstalada, four energies, autoconsumo, cau
            ' and a final field. Each field ends in a semicolon except the last, which ends the
            ' line.
            For Each Fila As DataRow In Tabla.Rows

                Fichero.Write(IIf(Fila("nudo").ToString() <> "", Fila("nudo").ToString(), "") & ";")

                ' A non-null coordinate goes through Datos.RoundSys with 3 decimals and is
                ' formatted "0.000", for example 123.45678 becomes "123.457". A null coordinate is
                ' written as "0". The decimal separator follows the current culture.
                If (Fila("x").ToString <> "") Then
                    Fichero.Write(IIf(Fila("x").ToString <> "" Or Fila("x") = 0, Format(Datos.RoundSys(Fila("x"), 3), "0.000"), "0") & ";")
                Else
                    Fichero.Write("0" + ";")
                End If

                If (Fila("y").ToString <> "") Then
                    Fichero.Write(IIf(Fila("y").ToString <> "" Or Fila("y") = 0, Format(Datos.RoundSys(Fila("y"), 3), "0.000"), "0") & ";")
                Else
                    Fichero.Write("0" + ";")
                End If

                If (Fila("z").ToString <> "") Then
                    Fichero.Write(IIf(Fila("z").ToString <> "" Or Fila("z") = 0, Format(Datos.RoundSys(Fila("z"), 3), "0.000"), "0") & ";")
                Else
                    Fichero.Write("0" + ";")
                End If

                Fichero.Write(IIf(Fila("Cil").ToString <> "", Fila("Cil").ToString(), "") & ";")

                Fichero.Write(IIf(Fila("Cini").ToString <> "", Fila("Cini").ToString(), "") & ";")

                Fichero.Write(IIf(Fila("municipio").ToString <> "", Fila("municipio").ToString(), "") & ";")

                Fichero.Write(IIf(Fila("provincia").ToString <> "", Fila("provincia").ToString(), "") & ";")

                Fichero.Write(IIf(Fila("calidad").ToString <> "", Fila("calidad").ToString(), "") & ";")

                Fichero.Write(IIf(Fila("conexion").ToString <> "", Fila("conexion").ToString(), "") & ";")

                ' The stored voltage text is parsed again, so a value that never became numeric,
                ' such as an unparsable three-character suffix, is written as "0". A numeric one
                ' such as 0.4 is written as "0.400".
                If Fila("tension").ToString <> "" Then
                    Dim dec As Double
                    If Double.TryParse(Fila("tension").ToString, dec) Then
                        Fichero.Write(IIf(Fila("tension").ToString <> "", Format(Double.Parse(Fila("tension")), "0.000"), "0") & ";")
                    Else
                        Fichero.Write("0" + ";")
                    End If

                Else
                    Fichero.Write("0" + ";")

                End If

                ' Installed power is written with three decimals, for example 1500 becomes
                ' "1500.000". A null value is written as "0".
                If Fila("potinstalada").ToString <> "" Then
                    Fichero.Write(IIf(Fila("potinstalada").ToString <> "", Format(Double.Parse(Fila("potinstalada")), "0.000"), "0") & ";")
                Else
                    Fichero.Write("0" + ";")
                End If

                ' Each energy column follows the same pattern as installed power: null sums from
                ' the queries above come out as "0", and other values get three decimals.
                If Fila("EnergiaActivaProducida").ToString <> "" Then
                    Fichero.Write(IIf(Fila("EnergiaActivaProducida").ToString <> "", Format(Double.Parse(Fila("EnergiaActivaProducida")), "0.000"), "0") & ";")
                Else
                    Fichero.Write("0" + ";")
                End If


                If Fila("EnergiaActivaConsumida").ToString <> "" Then
                    Fichero.Write(IIf(Fila("EnergiaActivaConsumida").ToString <> "", Format(Double.Parse(Fila("EnergiaActivaConsumida")), "0.000"), "0") & ";")
                Else
                    Fichero.Write("0" + ";")
                End If

                If Fila("EnergiaReactivaProducida").ToString <> "" Then
                    Fichero.Write(IIf(Fila("EnergiaReactivaProducida").ToString <> "", Format(Double.Parse(Fila("EnergiaReactivaProducida")), "0.000"), "0") & ";")
                Else
                    Fichero.Write("0" + ";")
                End If


                If Fila("EnergiaReactivaConsumida").ToString <> "" Then
                    Fichero.Write(IIf(Fila("EnergiaReactivaConsumida").ToString <> "", Format(Double.Parse(Fila("EnergiaReactivaConsumida")), "0.000"), "0") & ";")
                Else
                    Fichero.Write("0" + ";")
                End If

                ' This writes the self-consumption flag, 1 or 0, as set in the fill loop.
                Fichero.Write(IIf(Fila("autoconsumo").ToString <> "", Fila("autoconsumo").ToString, "") & ";")

                Fichero.Write(IIf(Fila("cau").ToString <> "", Fila("cau").ToString(), "") & ";")

                Fichero.Write(IIf(Fila("cupssa").ToString <> "", Fila("cau").ToString(), "") & vbNewLine)

            Next

            Fichero.Close()
            MessageBox.Show("Formulario A2 - Fichero creado correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        Catch ex As Exception
            ' Any failure, whether in the queries, the table rebuild or the file writing, ends the
            ' method here with the exception message.
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub
#End Region

End Class
