' Builds a semicolon-separated text report of the previous calendar year's supply points for the
' current company, then tells the user whether it worked. A first query totals active and reactive
' consumption per 20-character CUPS, and each total then drives further lookups for location,
' subscriber, tariff, contracted power and billed power. Each finished row goes into a scratch
' table named by nombretabla1, which is dropped and recreated on every run. That table is then
' written line by line to a file under AppPath. Shared state read here includes db, CodigoEmpresa,
' nombretabla1, zonaCalidad and fechaAlta, and db is used as an open connection.
Imports System.IO


Partial Public Class frmGenerar42015
    Inherits System.Windows.Forms.Form

    Private Sub Formulario1()
        Try
            ' CodEmp feeds both the COD_DIS column and the output file name, so both carry the
            ' same code.
            Dim CodEmp = CodigoEmpR1(CodigoEmpresa)
            ' Joins receipts to their toll invoices and groups on the first 20 characters of CUPS.
            ' Each group sums periods 1 to 6 of active and of reactive consumption for invoices
            ' dated in the previous year. For example, period values 100, 50 and 0 (the others
            ' zero) give TotalActiva 150.
            Dim co As New SqlClient.SqlCommand("select left(r.cups,20) as cups, sum(totconsumop1+totconsumop2+totconsumop3+totconsumop4+totconsumop5+totconsumop6) as TotalActiva, " & _
                                                " sum(totconsumoreacp1+totconsumoreacp2+totconsumoreacp3+totconsumoreacp4+totconsumoreacp5+totconsumoreacp6) as TotalReactiva " & _
                                                " from recibografico r inner join FacturaPeaje f on r.empresa=f.empresa " & _
                                                " and r.añolectura=f.año and r.bimlectura=f.mes and r.codabonado=f.codabonado and r.numfactura=f.numfactura " & _
                                                " where f.empresa=@empresa " & _
                                                " and year(fecha) = " & Now.Year - 1 & " group by left(r.cups,20)", db)
            co.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            ' A timeout of zero removes the time limit, so long aggregations are not cut off.
            co.CommandTimeout = 0
            Dim da As New SqlClient.SqlDataAdapter(co)
            Dim ta1 As New DataTable
            da.Fill(ta1)
            ' With no consumption groups there is nothing to report, so the method returns before
            ' the scratch table or the file is touched.
            If ta1.Rows.Count = 0 Then
                MsgBox("Formulario 1 - No hay datos para procesar Fichero.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            Dim comando7 As New SqlClient.SqlCommand("Drop table " & nombretabla1 & "", db)
            comando7.CommandTimeout = 0
            ' The empty Catch lets the drop fail silently when the table does not exist yet, as on
            ' a first run, so the CREATE below always starts from a fresh table.
            Try
                comando7.ExecuteNonQuery()
            Catch
            End Try

            comando7.CommandText = "CREATE TABLE " & nombretabla1 & " (nudo nvarchar(20),x float, y float,z float, cnae nvarchar(5), equipo nvarchar(3), tarifa nvarchar(3), calidad nvarchar(2), CUPS nvarchar(22), COD_DIS nvarchar(6), municipio nvarchar(5), provincia nvarchar(2), conexion nvarchar(1), tension nvarchar(12), estado nvarchar(1), potcontratada float, potfacturada float, potadscrita float, activa float, reactiva float, año int)"
            comando7.ExecuteNonQuery()

            ' Filling from the newly created, empty table gives taLineas the exact column schema
            ' that NewRow needs, with no data rows.
            Dim scLineas As New SqlClient.SqlCommand("Select * from " & nombretabla1 & "", db)
            scLineas.CommandTimeout = 0
            Dim daLineas As New SqlClient.SqlDataAdapter(scLineas)
            Dim taLineas As New DataTable
            daLineas.Fill(taLineas)
            Dim cbLineas = New SqlClient.SqlCommandBuilder(daLineas)

            ' One output row is built per consumption group. The various Continue For exits drop
            ' the half-built nRow, because it is only added to taLineas at the end of the loop
            ' body.
            For Each row As DataRow In ta1.Rows
                Dim nRow As DataRow
                nRow = taLineas.NewRow()
                ' Totals are stored as their string form. An empty string, from a NULL sum,
                ' becomes DBNull, and the writer later prints that as "0;".
                If row("TotalActiva").ToString <> "" Then
                    nRow("activa") = row("TotalActiva").ToString
                Else
                    nRow("activa") = DBNull.Value
                End If
                If row("TotalReactiva").ToString <> "" Then
                    nRow("reactiva") = row("TotalReactiva").ToString
                Else
                    nRow("reactiva") = DBNull.Value
                End If

                ' Fetches subscriber, location and voltage data for this CUPS in the reporting
                ' year. Only the first row is used later, so when several subscribers share the
                ' CUPS, the one that sorts first supplies these fields.
                Dim c As String = "SELECT distinct left(recibografico.CUPS,20) as CUPS,abonados.fechabaja, " & _
                                fechaAlta & ", abonados.potenciaadscrita, " & _
                                " Abonados.Longitud, Abonados.Latitud, Abonados.Altitud, recibografico.CodAbonado, Ciudades.CodigoINE as Municipio, " & _
                                " Tablaprovincias.CodigoINE AS Provincia, ten.DESCRIPCION as tension, Abonados.Condabo " & _
                                " FROM recibografico left join abonados on recibografico.empresa=abonados.empresa and recibografico.codabonado=abonados.codabonado " & _
                                " left JOIN  Ciudades ON abonados.Ciudad = Ciudades.codigo AND Abonados.empresa = Ciudades.empresa " & _
                                " left JOIN tablaprovincias ON tablaprovincias.[prov-emp] = Abonados.empresa AND tablaprovincias.[prov-cod] = ciudades.provincia " & _
                                " left join TENSIONSUMINISTRO ten on ten.Empresa = Abonados.empresa and ten.CODIGO = Abonados.tensión " & _
                                " WHERE recibografico.Empresa=@empresa and left(recibografico.cups,20) = @cups and year(recibografico.fecha)=" & Now.Year - 1 & _
                                " order by cups"
                Dim co2 As New SqlClient.SqlCommand(c, db)
                co2.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                co2.Parameters.Add("@cups", SqlDbType.NVarChar).Value = row("CUPS").ToString
                co2.CommandTimeout = 0
                Dim da2 As New SqlClient.SqlDataAdapter(co2)
                Dim ta2 As New DataTable
                da2.Fill(ta2)

                ' A CUPS with consumption but no matching receipt row in the reporting year is
                ' left out of the file.
                If ta2.Rows.Count = 0 Then
                    Continue For
                End If

                ' nudo is always empty here, so the first field of every line is empty.
                nRow("nudo") = ""
                nRow("x") = ta2.Rows(0)("Longitud")
                nRow("y") = ta2.Rows(0)("Latitud")
                nRow("z") = ta2.Rows(0)("Altitud")
                nRow("equipo") = Equipo(ta2.Rows(0)("CodAbonado"))
                nRow("calidad") = zonaCalidad
                ' Reads the subscriber's receipts for the year, newest billing period first, so
                ' row 0 holds the latest cnae, contracted power and CNE tariff code.
                Dim co3 As New SqlClient.SqlCommand("select r.CUPS,r.cnae,r.pckw_ab,r.potenciafacturar, t.CodigoCNE as tarifa" & _
                                                        " from recibografico r left join TarifasAccesoCNE t on r.empresa = t.Empresa " & _
                                                        " and r.tarifa = t.Codigo" & _
                                                        " where r.empresa=@empresa And CodAbonado=@abonado" & _
                                                        " And year(fecha) = " & Now.Year - 1 & " " & _
                                                        " order by r.bimlectura desc", db)
                co3.Parameters.Add("@abonado", SqlDbType.Int).Value = ta2.Rows(0)("CodAbonado")
                co3.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                co3.CommandTimeout = 0
                Dim da3 As New SqlClient.SqlDataAdapter(co3)
                Dim ta3 As New DataTable
                da3.Fill(ta3)

                ' When the lookup by subscriber code finds nothing, it is retried by CUPS prefix.
                ' The row is skipped only if both lookups come back empty.
                If ta3.Rows.Count = 0 Then
                    co3 = New SqlClient.SqlCommand("select r.CUPS,r.cnae,r.pckw_ab,r.potenciafacturar, t.CodigoCNE as tarifa" & _
                                                        " from recibografico r left join TarifasAccesoCNE t on r.empresa = t.Empresa " & _
                                                        " and r.tarifa = t.Codigo" & _
                                                        " where r.empresa=@empresa And left(CUPS,20)=@cups" & _
                                                        " And year(fecha) = " & Now.Year - 1 & " " & _
                                                        " order by r.bimlectura desc", db)
                    co3.Parameters.Add("@cups", SqlDbType.NVarChar).Value = row("CUPS")
                    co3.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                    co3.CommandTimeout = 0
                    Dim da31 As New SqlClient.SqlDataAdapter(co3)
                    Dim ta31 As New DataTable
                    da31.Fill(ta31)

                    If ta31.Rows.Count = 0 Then
                        Continue For
                    Else
                        ta3 = ta31
                    End If
                End If

                ' Assigned power falls back to pckw_ab from the latest receipt when
                ' potenciaadscrita is empty or exactly "0". For example, potenciaadscrita "0" with
                ' pckw_ab "5.5" gives "5.5". If both are empty, the column becomes DBNull.
                Dim potads As String = IIf(ta2.Rows(0)("potenciaadscrita").ToString = "" Or ta2.Rows(0)("potenciaadscrita").ToString = "0", ta3.Rows(0)("pckw_ab").ToString, ta2.Rows(0)("potenciaadscrita").ToString).ToString
                nRow("potadscrita") = IIf(potads <> "", potads, DBNull.Value)

                nRow("CUPS") = row("CUPS")
                nRow("COD_DIS") = CodEmp
                ' A 5-character INE code is passed to getMunicipioINE as is, and a 6-character one
                ' is cut to its first five. Any other length leaves municipio NULL, which is
                ' written as an empty field.
                If ta2.Rows(0)("Municipio").ToString.Length = 5 Then
                    nRow("municipio") = getMunicipioINE(ta2.Rows(0)("Municipio").ToString)
                ElseIf ta2.Rows(0)("Municipio").ToString.Length = 6 Then
                    nRow("municipio") = getMunicipioINE(ta2.Rows(0)("Municipio").ToString.Substring(0, 5))
                End If
                ' Only a 5-character province code is used, and its first two characters become
                ' provincia. Other lengths leave the field empty.
                If ta2.Rows(0)("Provincia").ToString.Length = 5 Then
                    nRow("provincia") = ta2.Rows(0)("Provincia").ToString.Substring(0, 2)
                End If
                nRow("conexion") = "A"

                Dim tension As String = ""
                If ta2.Rows(0)("Tension").ToString <> "" Then
                    ' For voltage descriptions containing "X", the last three characters are read
                    ' as a number and divided by 1000. For example, "3X400" gives "400", which
                    ' becomes 0.400. Text that does not parse is kept as the raw three characters.
                    If ta2.Rows(0)("Tension").ToString.ToUpper.Contains("X") Then
                        Dim num As Integer = ta2.Rows(0)("Tension").ToString.Length
                        tension = ta2.Rows(0)("Tension").ToString.Substring(num - 3, 3)
                        Dim n As Double
                        If Double.TryParse(tension, n) Then
                            tension = FormatNumber(n / 1000, 3)
                        End If
                    Else
                        ' Without "X", descriptions longer than two characters are also cut to
                        ' their last three, so "230" becomes 0.230. A one- or two-character value
                        ' is parsed whole, so "15" gives 0.015.
                        tension = ta2.Rows(0)("Tension")
                        If tension.Length > 2 Then
                            Dim num As Integer = ta2.Rows(0)("Tension").ToString.Length
                            tension = ta2.Rows(0)("Tension").ToString.Substring(num - 3, 3)
                        End If
                        Dim n As Double
                        If Double.TryParse(tension, n) Then
                            tension = FormatNumber(n / 1000, 3)
                        End If
                    End If
                End If
                nRow("tension") = IIf(tension <> "", tension, DBNull.Value)

                Dim estado As String = ""
                ' Any status other than "BAJA" counts as active ("0"). A "BAJA" subscriber is "1"
                ' only if fechabaja falls on or before 31 December of the reporting year, and "0"
                ' if it falls later. A "BAJA" with no fechabaja leaves estado as an empty string.
                If ta2.Rows(0)("Condabo").ToString.ToUpper <> "BAJA" Then
                    estado = "0"
                Else
                    If ta2.Rows(0)("fechabaja").ToString <> "" Then
                        If Date.Parse(ta2.Rows(0)("fechabaja").ToString) <= CDate("31/12/" & Now.Year - 1) Then
                            estado = "1"
                        Else
                            estado = "0"
                        End If
                    End If
                End If
                nRow("estado") = estado

                nRow("cnae") = IIf(ta3.Rows(0)("cnae").ToString <> "", ta3.Rows(0)("cnae").ToString, "")
                ' When pckw_ab is empty, potcontratada stays NULL, and the writer prints "0" for
                ' it.
                If ta3.Rows(0)("pckw_ab").ToString <> "" Then
                    nRow("potcontratada") = ta3.Rows(0)("pckw_ab").ToString
                End If

                ' Pulls the six billed-power periods from this CUPS's toll invoices, newest month
                ' first, so only the latest invoice is examined. A CUPS with no such invoice is
                ' skipped entirely.
                Dim co5 As New SqlClient.SqlCommand("select potfactp1,potfactp2,potfactp3,potfactp4,potfactp5,potfactp6 from recibografico r inner join FacturaPeaje f on r.empresa=f.empresa " & _
                                                    " and r.añolectura=f.año and r.bimlectura=f.mes and r.codabonado=f.codabonado and r.numfactura=f.numfactura" & _
                                                    " where f.empresa=@empresa and left(CUPS,20) = @cups and year(fecha) = " & Now.Year - 1 & " order by Mes desc", db)

                co5.Parameters.Add("@cups", SqlDbType.NVarChar).Value = row("CUPS").ToString
                co5.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                co5.CommandTimeout = 0
                Dim da5 As New SqlClient.SqlDataAdapter(co5)
                Dim ta5 As New DataTable
                da5.Fill(ta5)
                If ta5.Rows.Count = 0 Then
                    Continue For
                End If

                ' Billed power is the largest of the six periods on that latest invoice, with
                ' empty periods ignored. For example, 10, 15, empty, 12, empty, empty gives 15. If
                ' every period is empty, the result is 0.
                Dim pc As Double = 0
                For i As Integer = 0 To 5
                    If ta5.Rows(0)(i).ToString <> "" Then
                        If ta5.Rows(0)(i) > pc Then
                            pc = ta5.Rows(0)(i)
                        End If
                    End If
                Next
                nRow("potfacturada") = pc

                Dim tarifa As String = ""
                If ta3.Rows(0)("tarifa").ToString <> "" Then
                    tarifa = ta3.Rows(0)("tarifa").ToString
                Else
                    tarifa = ""
                End If
                nRow("tarifa") = tarifa
                ' Every row is stamped with the reporting year, one before the current year,
                ' matching the year filter used in all the queries.
                nRow("año") = Now.Year - 1

                ' Rows are only collected in memory. The file below is written from taLineas, in
                ' the order the consumption groups were returned.
                taLineas.Rows.Add(nRow)

            Next
            ' Opening with append False overwrites any earlier file for the same company code and
            ' year.
            Using fichero As New StreamWriter(AppPath(True) & "\CIR4_2015_1_" & CodEmp & "_" & Now.Year - 1 & ".txt", False)
            ' Each line has 21 semicolon-separated fields in the table's column order, and año
            ' ends the line. Numeric fields are formatted with three decimals, and missing values
            ' become "0".
            For Each r2 As DataRow In taLineas.Rows
                fichero.Write(IIf(r2("nudo").ToString <> "", r2("nudo").ToString, "") & ";")
                If r2("x").ToString <> "" Then
                    ' Coordinates go through RoundSys with 0 before being formatted as "0.000". A
                    ' missing coordinate is written as "0".
                    fichero.Write(IIf(r2("x").ToString <> "" Or r2("x") = 0, Format(RoundSys(r2("x"), 0), "0.000"), "0") & ";")
                Else
                    fichero.Write("0;")
                End If
                If r2("y").ToString <> "" Then
                    fichero.Write(IIf(r2("y").ToString <> "" Or r2("y") = 0, Format(RoundSys(r2("y"), 0), "0.000"), "0") & ";")
                Else
                    fichero.Write("0;")
                End If
                If r2("z").ToString <> "" Then
                    fichero.Write(IIf(r2("z").ToString <> "" Or r2("z") = 0, Format(RoundSys(r2("z"), 0), "0.000"), "0") & ";")
                Else
                    fichero.Write("0;")
                End If
                fichero.Write((IIf(r2("cnae").ToString <> "", r2("cnae").ToString, "")) & ";")
                fichero.Write((IIf(r2("equipo").ToString <> "", r2("equipo").ToString, "")) & ";")
                fichero.Write((IIf(r2("tarifa").ToString <> "", r2("tarifa").ToString, "")) & ";")
                fichero.Write((IIf(r2("calidad").ToString <> "", r2("calidad").ToString, "")) & ";")
                fichero.Write((IIf(r2("CUPS").ToString <> "", r2("CUPS").ToString, "")) & ";")
                fichero.Write((IIf(r2("COD_DIS").ToString <> "", r2("COD_DIS").ToString, "")) & ";")
                fichero.Write((IIf(r2("municipio").ToString <> "", r2("municipio").ToString, "")) & ";")
                fichero.Write((IIf(r2("provincia").ToString <> "", r2("provincia").ToString, "")) & ";")
                fichero.Write((IIf(r2("conexion").ToString <> "", r2("conexion").ToString, "")) & ";")
                ' A voltage that did not parse to a number when the row was built, for example raw
                ' text, is written as "0" instead of its text.
                If r2("tension").ToString <> "" Then
                    Dim n As Double
                    If Double.TryParse(r2("tension").ToString, n) Then
                        fichero.Write((IIf(r2("tension").ToString <> "", Format(Double.Parse(r2("tension")), "0.000"), "0") & ";"))
                    Else
                        fichero.Write("0;")
                    End If
                Else
                    fichero.Write("0;")
                End If
                fichero.Write((IIf(r2("estado").ToString <> "", r2("estado").ToString, "")) & ";")
                If r2("potcontratada").ToString <> "" Then
                    fichero.Write((IIf(r2("potcontratada").ToString <> "", Format(Double.Parse(r2("potcontratada")), "0.000"), "0") & ";"))
                Else
                    fichero.Write("0;")
                End If
                If r2("potfacturada").ToString <> "" Then
                    fichero.Write((IIf(r2("potfacturada").ToString <> "", Format(Double.Parse(r2("potfacturada")), "0.000"), "0") & ";"))
                Else
                    fichero.Write("0;")
                End If
                If r2("potadscrita").ToString <> "" Then
                    ' An empty assigned power is caught by the outer If and written as "0". The
                    ' inner fallback to contracted power is only reached when potadscrita has a
                    ' value.
                    fichero.Write((IIf(r2("potadscrita").ToString <> "", Format(Double.Parse(r2("potadscrita")), "0.000"), IIf(r2("potcontratada").ToString <> "", Format(Double.Parse(r2("potcontratada")), "0.000"), "0")) & ";"))
                Else
                    fichero.Write("0;")
                End If
                If r2("activa").ToString <> "" Then
                    fichero.Write((IIf(r2("activa").ToString <> "", Format(Double.Parse(r2("activa")), "0.000"), "0") & ";"))
                Else
                    fichero.Write("0;")
                End If
                If r2("reactiva").ToString <> "" Then
                    fichero.Write((IIf(r2("reactiva").ToString <> "", Format(Double.Parse(r2("reactiva")), "0.000"), "0") & ";"))
                Else
                    fichero.Write("0;")
                End If
                ' año closes the line with vbNewLine in place of a separator, so no line ends with
                ' a trailing semicolon.
                fichero.Write((IIf(r2("año").ToString <> "", r2("año").ToString, "")) & vbNewLine)

            Next
            End Using
            ' Reached only if every query and every write succeeded. Any exception along the way
            ' jumps to the Catch, which shows its message instead.
            MessageBox.Show("Formulario 1 - Fichero creado correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
