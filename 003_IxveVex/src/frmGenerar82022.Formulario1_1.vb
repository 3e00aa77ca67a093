' Builds a semicolon-separated text file for the previous calendar year, with one line per supply
' point, from the customer, billing and consumption tables. Formulario1_1 first selects the
' customers with consumption records in that year. It then recreates a work table named by
' nombretabla1_1 and uses it as an empty schema for an in-memory DataTable, filling each row from
' three further per-customer queries for contract data, billed powers and summed energy. The file
' is written from those in-memory rows. It depends on the shared connection db and on
' CodigoEmpresa, fechaAlta and zonaCalidad being set before the call.
Imports System.Data.SqlClient
Imports System.IO
Partial Public Class frmGenerar82022
    Inherits System.Windows.Forms.Form


    Private Sub Formulario1_1()

        ' Any exception in the body, such as a failed query, an unparseable fechabaja or a CUPS
        ' shorter than 20 characters, ends the whole run and shows only its message.
        Try
            ' The distributor code is used both for the COD_DIS column and in the output file
            ' name.
            Dim empresaR1 As String = CodigoEmpR1(CodigoEmpresa)
            Dim orden As String
            ' The self-join with Abo1 keeps, for each CUPS, only the customer whose code equals
            ' the highest cliente recorded for that CUPS in the previous year's consumption. When
            ' a supply point changed holder, only the latest holder is reported. fechaAlta is
            ' pasted in as a column name of abonados.
            orden = "SELECT distinct left(ConsumosClientesREE.CUPS,20) as CUPS,ConsumosClientesREE.Año,abonados.fechabaja, abonados." + fechaAlta + ", abonados.potenciaadscrita, " +
              "Abonados.Longitud, Abonados.Latitud,Abonados.Altitud, Abonados.CodAbonado," +
              " Ciudades.CodigoINE as Municipio, Tablaprovincias.CodigoINE AS Provincia," +
              " ten.DESCRIPCION as tension, Abonados.Condabo" +
              " FROM abonados left JOIN " +
              " Ciudades ON abonados.Ciudad = Ciudades.codigo And Abonados.empresa = Ciudades.empresa left JOIN tablaprovincias ON tablaprovincias.[prov-emp] = Abonados.empresa And tablaprovincias.[prov-cod] = ciudades.provincia" +
              " left join TENSIONSUMINISTRO ten on ten.Empresa = Abonados.empresa And ten.CODIGO = Abonados.tensión" +
              " left join ConsumosClientesREE On abonados.CodAbonado = ConsumosClientesREE.cliente" +
              " inner join abonados as Abo1 on abonados.empresa=abo1.empresa And abonados.cups=abo1.cups " +
              " And abo1.codabonado=(select max(cliente) from consumosclientesree as Abo2 where año=" & Now.Year - 1 & " And Abo1.cups=abo2.cups)" +
              " WHERE abonados.codabonado=abo1.codabonado And " +
              "ConsumosClientesREE.CUPS in " +
              "(SELECT CUPS FROM dbo.ConsumosClientesREE GROUP BY Año, CUPS HAVING (Año = " & Now.Year - 1 & ")) " +
              "And año = " & Now.Year - 1 & ""

            Dim comand As SqlCommand
            comand = New SqlCommand(orden, db)
            ' A CommandTimeout of 0 makes ADO.NET wait indefinitely, so long queries over a full
            ' year are not cut off.
            comand.CommandTimeout = 0
            Dim data As SqlDataAdapter
            Dim dt As DataTable
            data = New SqlDataAdapter(comand)
            dt = New DataTable
            data.Fill(dt)
            ' Returning here happens before the work table is dropped, so the previous table and
            ' any earlier file stay untouched.
            If dt.Rows.Count = 0 Then
                MsgBox("Formulario 1_1 - No hay datos para procesar Fichero.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            Dim comand1 As SqlCommand
            ' The drop has its own empty Catch so that a missing table, as on a first run, does
            ' not stop the process. The CREATE below then always starts from an empty table.
            comand1 = New SqlCommand("Drop table " & nombretabla1_1 & "", db)
            comand1.CommandTimeout = 0
            Try
                comand1.ExecuteNonQuery()
            Catch ex As Exception

            End Try

            ' This schema fixes the column names and order used by both the row-building loop and
            ' the file writer. Any rename here must be repeated in both places.
            comand1.CommandText = "CREATE TABLE " & nombretabla1_1 & " (nudo nvarchar(20),x float, y float, z float, " +
              "cnae nvarchar(5), equipo nvarchar(3), tarifa nvarchar(3), calidad nvarchar(2), " +
              "CUPS nvarchar(22), COD_DIS nvarchar(6), municipio nvarchar(5), provincia nvarchar(2), conexion nvarchar(1)," +
              " tension nvarchar(12), estado nvarchar(1), potcontratada float, potfacturada float, " +
              "potadscrita float, activa float, reactiva float, año int)"
            comand1.ExecuteNonQuery()

            Dim comand2 As SqlCommand
            Dim data2 As SqlDataAdapter
            Dim dt2 As DataTable
            Dim dr2 As SqlCommandBuilder
            ' Selecting from the freshly created, empty table returns no rows but gives dt2 the
            ' full schema, so NewRow produces rows with exactly these columns.
            comand2 = New SqlCommand("Select * from " & nombretabla1_1 & "", db)
            comand2.CommandTimeout = 0
            data2 = New SqlDataAdapter(comand2)
            dt2 = New DataTable
            data2.Fill(dt2)
            dr2 = New SqlCommandBuilder(data2)


            ' Each main row yields at most one output row. If any of the three lookups below
            ' returns nothing, Continue For drops that supply point, so the file can have fewer
            ' lines than dt has rows.
            For Each dr As DataRow In dt.Rows

                Dim ddr As DataRow
                ddr = dt2.NewRow()
                ddr("nudo") = ""
                ddr("x") = dr("Longitud")
                ddr("y") = dr("Latitud")
                ddr("z") = dr("Altitud")
                ' equipo comes from the Equipo helper keyed by customer code. calidad is the same
                ' zonaCalidad value for every row.
                ddr("equipo") = Equipo(dr("CodAbonado"))
                ddr("calidad") = zonaCalidad

                Dim comand3 As SqlCommand
                Dim data3 As SqlDataAdapter
                Dim dt3 As DataTable
                ' Billing records are matched with LIKE on the first 20 characters of the CUPS
                ' wrapped in %, restricted to am = 'A' and the previous year, and sorted newest
                ' bimlectura first. Only row 0 is read, so the latest reading supplies cnae,
                ' pckw_ab and tarifa.
                comand3 = New SqlCommand("select r.cups,r.cnae,r.pckw_ab,r.potenciafacturar, t.CodigoCNE as tarifa" +
                            " from recibografico r left join TarifasAccesoCNE t" +
                            " on r.empresa = t.Empresa And r.tarifa = t.Codigo" +
                            " where r.empresa=@empresa And" +
                            " r.am = 'A' and CUPS like @cups and" +
                            " r.añolectura = " & Now.Year - 1 & " order by r.bimlectura desc", db)
                comand3.Parameters.Add("@abonado", SqlDbType.Int).Value = dr("CodAbonado")
                comand3.Parameters.Add("@cups", SqlDbType.NVarChar).Value = "%" & dr("CUPS").ToString.Substring(0, 20) & "%"
                comand3.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                comand3.CommandTimeout = 0
                data3 = New SqlDataAdapter(comand3)
                dt3 = New DataTable

                data3.Fill(dt3)
                If dt3.Rows.Count = 0 Then
                    Continue For
                End If
                ' Adscribed power comes from the customer record unless it is empty or "0". In
                ' that case it falls back to the latest billed pckw_ab; for example
                ' potenciaadscrita "0" with pckw_ab "15" gives "15".
                Dim potads As String = IIf(dr("potenciaadscrita").ToString = "" Or dr("potenciaadscrita").ToString = "0", dt3.Rows(0)("pckw_ab").ToString, dr("potenciaadscrita").ToString).ToString
                ddr("potadscrita") = IIf(potads <> "", potads, DBNull.Value)
                ddr("CUPS") = dr("CUPS")
                ddr("COD_DIS") = empresaR1
                ' A 5-character INE code is passed through as it is, and a 6-character code is cut
                ' to its first 5 before the lookup. Any other length leaves municipio null.
                If dr("Municipio").ToString.Length = 5 Then
                    ddr("municipio") = getMunicipioINE(dr("Municipio").ToString)
                ElseIf dr("Municipio").ToString.Length = 6 Then
                    ddr("municipio") = getMunicipioINE(dr("Municipio").ToString.Substring(0, 5))
                End If
                ' A province code shorter than 2 characters leaves provincia null.
                If dr("Provincia").ToString.Length >= 2 Then
                    ddr("provincia") = dr("Provincia").ToString.Substring(0, 2)
                End If
                ddr("conexion") = "A"

                ' Voltage descriptions are reduced to their last three characters and divided by
                ' 1000, so "3X400" gives 400, which becomes "0.400". A value without X of up to 2
                ' characters is parsed whole, so "20" becomes "0.020". If parsing fails, the raw
                ' text is stored, and the writer later leaves that field empty.
                Dim ten As String = ""
                If dr("Tension").ToString <> "" Then
                    If dr("Tension").ToString.ToUpper.Contains("X") Then
                        Dim pos As Integer = dr("Tension").ToString.Length
                        ten = dr("Tension").ToString.Substring(pos - 3, 3)
                        Dim tentr As Double
                        If Double.TryParse(ten, tentr) Then
                            ten = FormatNumber(tentr / 1000, 3)
                        End If
                    Else
                        ten = dr("Tension")
                        If ten.Length > 2 Then
                            Dim pos As Integer = dr("Tension").ToString.Length
                            ten = dr("Tension").ToString.Substring(pos - 3, 3)
                        End If
                        Dim tentr As Double
                        If Double.TryParse(ten, tentr) Then
                            ten = FormatNumber(tentr / 1000, 3)
                        End If
                    End If
                End If
                ddr("tension") = IIf(ten <> "", ten, DBNull.Value)
                ' Any Condabo other than BAJA, in any letter case, gives estado "0". For BAJA,
                ' estado is "1" if fechabaja is on or before 31 December of the previous year,
                ' otherwise "0". BAJA with no fechabaja leaves an empty string.
                Dim estad As String = ""
                If dr("Condabo").ToString.ToUpper <> "BAJA" Then
                    estad = "0"
                Else
                    If dr("fechabaja").ToString <> "" Then
                        If Date.Parse(dr("fechabaja").ToString) <= "31/12/" & Now.Year - 1 Then
                            estad = "1"
                        Else
                            estad = "0"
                        End If
                    End If
                End If
                ddr("estado") = estad
                ' potcontratada is set only when the latest billing row has a pckw_ab value;
                ' otherwise it stays null and is written as an empty field.
                ddr("cnae") = IIf(dt3.Rows(0)("cnae").ToString <> "", dt3.Rows(0)("cnae").ToString, "")
                If dt3.Rows(0)("pckw_ab").ToString <> "" Then
                    ddr("potcontratada") = dt3.Rows(0)("pckw_ab").ToString
                End If

                Dim comand4 As SqlCommand
                Dim data4 As SqlDataAdapter
                Dim dt4 As DataTable
                ' Invoices are joined to their billing records for the previous year and sorted
                ' newest month first. Row 0 is the latest invoice, and its six period powers are
                ' read below.
                comand4 = New SqlCommand("select potfactp1,potfactp2,potfactp3,potfactp4,potfactp5,potfactp6" +
                        " from recibografico r inner join FacturaPeaje f" +
                        " on r.empresa=f.empresa  and r.añolectura=f.año and r.bimlectura=f.mes and r.codabonado=f.codabonado and r.numfactura=f.numfactura and r.am = 'A'" +
                        " where f.empresa=@empresa and CUPS like @cups and" +
                        " año = " & Now.Year - 1 & "  order by Mes desc", db)
                comand4.Parameters.Add("@abonado", SqlDbType.Int).Value = dr("CodAbonado")
                comand4.Parameters.Add("@cups", SqlDbType.NVarChar).Value = "%" & dr("CUPS").ToString.Substring(0, 20) & "%"
                comand4.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                comand4.CommandTimeout = 0
                data4 = New SqlDataAdapter(comand4)
                dt4 = New DataTable

                data4.Fill(dt4)
                If dt4.Rows.Count = 0 Then
                    Continue For
                End If
                Dim val As Double = 0
                Dim cont As Integer = 0
                ' cont runs from 0 to 5, covering exactly the six potfactp columns in select
                ' order. The largest non-empty one is kept, so 10, 15 and four empty values give
                ' 15, and all empty gives 0. Changing the select list means changing the bound.
                Do
                    If dt4.Rows(0)(cont).ToString <> "" Then
                        If dt4.Rows(0)(cont) > val Then
                            val = dt4.Rows(0)(cont)
                        End If
                    End If
                    cont = cont + 1
                Loop While cont <= 5
                ddr("potfacturada") = val
                ' tarifa is the code from TarifasAccesoCNE, reached through a left join, and is
                ' empty when no mapping matched.
                Dim tarif As String = ""
                If dt3.Rows(0)("tarifa").ToString <> "" Then
                    tarif = dt3.Rows(0)("tarifa").ToString
                Else
                    tarif = ""
                End If
                ddr("tarifa") = tarif


                ' Active and reactive energy are summed over all six periods for the previous
                ' year. If any period column is entirely NULL, its SUM is NULL, which makes the
                ' whole total NULL in SQL, and the field is then written empty. Only the first
                ' group is used if the LIKE matches several CUPS.
                comand4 = New SqlCommand("SELECT cups, (SUM(ActivaP1) + SUM(ActivaP2) + SUM(ActivaP3) + SUM(ActivaP4) + SUM(ActivaP5) + SUM(ActivaP6)) AS TotalActiva , " +
                    " (SUM(ReactivaP1) + SUM(ReactivaP2) + SUM(ReactivaP3) + SUM(ReactivaP4) + SUM(ReactivaP5) + SUM(ReactivaP6)) as TotalReactiva " +
                    "FROM dbo.ConsumosClientesREE where empresa=@empresa and CUPS like @cups GROUP BY Año, CUPS HAVING" +
                    " (Año = " & Now.Year - 1 & ") ", db)
                comand4.Parameters.Add("@abonado", SqlDbType.Int).Value = dr("CodAbonado")
                comand4.Parameters.Add("@cups", SqlDbType.NVarChar).Value = "%" & dr("CUPS").ToString.Substring(0, 20) & "%"
                comand4.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                comand4.CommandTimeout = 0
                data4 = New SqlDataAdapter(comand4)
                dt4 = New DataTable

                data4.Fill(dt4)
                If dt4.Rows.Count = 0 Then
                    Continue For
                End If

                If dt4.Rows(0)("TotalActiva").ToString <> "" Then
                    ddr("activa") = dt4.Rows(0)("TotalActiva").ToString
                Else
                    ddr("activa") = DBNull.Value
                End If
                If dt4.Rows(0)("TotalReactiva").ToString <> "" Then
                    ddr("reactiva") = dt4.Rows(0)("TotalReactiva").ToString
                Else
                    ddr("reactiva") = DBNull.Value
                End If

                ' The row is added only to the in-memory table, which is the source for the file.
                ddr("año") = Now.Year - 1
                dt2.Rows.Add(ddr)


            Next

            ' The file is created in the AppPath(True) folder. Passing False overwrites, rather
            ' than appends to, any earlier file with the same distributor code and year.
            Dim file As New StreamWriter(AppPath(True) & "\CIR4_2015_1_" & empresaR1 & "_" & Now.Year - 1 & ".txt", False)
            For Each dr As DataRow In dt2.Rows
                ' The fields are written in schema order, each followed by ";", with año ending
                ' the line. Null or empty values become empty fields, so every line keeps 21
                ' positions.
                file.Write(IIf(dr("nudo").ToString <> "", dr("nudo").ToString, "") & ";")
                If dr("x").ToString <> "" Then
                    ' Coordinates pass through RoundSys with 0 and are printed with three decimals
                    ' using the current culture's decimal separator.
                    file.Write(IIf(dr("x").ToString <> "" Or dr("x") = 0, Format(RoundSys(dr("x"), 0), "0.000"), "") & ";")
                Else
                    file.Write(";")
                End If
                If dr("y").ToString <> "" Then
                    file.Write(IIf(dr("y").ToString <> "" Or dr("y") = 0, Format(RoundSys(dr("y"), 0), "0.000"), "") & ";")
                Else
                    file.Write(";")
                End If
                If dr("z").ToString <> "" Then
                    file.Write(IIf(dr("z").ToString <> "" Or dr("z") = 0, Format(RoundSys(dr("z"), 0), "0.000"), "") & ";")
                Else
                    file.Write(";")
                End If
                file.Write(IIf(dr("cnae").ToString <> "", dr("cnae").ToString, "") & ";")
                file.Write(IIf(dr("equipo").ToString <> "", dr("equipo").ToString, "") & ";")
                file.Write(IIf(dr("tarifa").ToString <> "", dr("tarifa").ToString, "") & ";")
                file.Write(IIf(dr("calidad").ToString <> "", dr("calidad").ToString, "") & ";")
                file.Write(IIf(dr("CUPS").ToString <> "", dr("CUPS").ToString, "") & ";")
                file.Write(IIf(dr("COD_DIS").ToString <> "", dr("COD_DIS").ToString, "") & ";")
                file.Write(IIf(dr("municipio").ToString <> "", dr("municipio").ToString, "") & ";")
                file.Write(IIf(dr("provincia").ToString <> "", dr("provincia").ToString, "") & ";")
                file.Write(IIf(dr("conexion").ToString <> "", dr("conexion").ToString, "") & ";")

                ' Voltage is re-parsed from the stored text. Text that is not numeric produces an
                ' empty field instead of an exception.
                If dr("tension").ToString <> "" Then
                    Dim vv As Double
                    If Double.TryParse(dr("tension").ToString, vv) Then
                        file.Write(IIf(dr("tension").ToString <> "", Format(Double.Parse(dr("tension")), "0.000"), "") & ";")
                    Else
                        file.Write(";")
                    End If
                Else
                    file.Write(";")
                End If
                file.Write(IIf(dr("estado").ToString <> "", dr("estado").ToString, "") & ";")
                ' The power and energy fields are parsed from their stored values and printed with
                ' three decimals. A null value becomes an empty field.
                If dr("potcontratada").ToString <> "" Then
                    file.Write(IIf(dr("potcontratada").ToString <> "", Format(Double.Parse(dr("potcontratada")), "0.000"), "") & ";")
                Else
                    file.Write(";")
                End If
                If dr("potfacturada").ToString <> "" Then
                    file.Write(IIf(dr("potfacturada").ToString <> "", Format(Double.Parse(dr("potfacturada")), "0.000"), "") & ";")
                Else
                    file.Write(";")
                End If
                If dr("potadscrita").ToString <> "" Then
                    file.Write(IIf(dr("potadscrita").ToString <> "", Format(Double.Parse(dr("potadscrita")), "0.000"), IIf(dr("potcontratada").ToString <> "", Format(Double.Parse(dr("potcontratada")), "0.000"), "")) & ";")
                Else
                    file.Write(";")
                End If
                If dr("activa").ToString <> "" Then
                    file.Write(IIf(dr("activa").ToString <> "", Format(Double.Parse(dr("activa")), "0.000"), "") & ";")
                Else
                    file.Write(";")
                End If
                If dr("reactiva").ToString <> "" Then
                    file.Write(IIf(dr("reactiva").ToString <> "", Format(Double.Parse(dr("reactiva")), "0.000"), "") & ";")
                Else
                    file.Write(";")
                End If
                ' vbNewLine ends each record with a carriage return and line feed.
                file.Write(IIf(dr("año").ToString <> "", dr("año").ToString, "") & vbNewLine)

            Next
            ' Closing the writer flushes the buffered output to disk before the success message is
            ' shown.
            file.Close()
            MessageBox.Show("Formulario 1 - Fichero creado correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            ' Errors are reported only through this message box, and the method then returns
            ' without rethrowing.
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

End Class
