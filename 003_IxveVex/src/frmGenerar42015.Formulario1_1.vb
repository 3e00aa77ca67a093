' Builds a semicolon-separated text file with one line per supply point (CUPS) for the previous
' calendar year, using the shared connection db and the shared values CodigoEmpresa, fechaAlta,
' nombretabla1_1 and zonaCalidad. One query selects the supply points that have consumption
' records for that year. For each of them, three more queries are run: the latest billing record,
' the latest toll invoice, and the yearly summed consumption. The answers fill a row of a work
' table that is dropped and recreated on every run. Only rows for which all three queries return
' data are kept, and these are then written to disk field by field.
Imports System.IO
Imports System.Data.SqlClient
Partial Public Class frmGenerar42015
    Inherits System.Windows.Forms.Form

#Region " Formulario 1.1"
    Private Sub Formulario1_1()
        Try
            ' The distributor code fills the COD_DIS column of every row and is also part of the
            ' output file name.
            Dim CodigoDistribuidora As String = CodigoEmpR1(CodigoEmpresa)
            ' The self-join on Abo1 keeps, for each CUPS, only the subscriber whose code equals
            ' the highest cliente in the previous year's consumption records, so a CUPS shared by
            ' several contracts gives one row. Running in 2016 filters every year test on 2015.
            ' fechaAlta supplies a column name that is spliced into the SELECT list.
            Dim sql As String = "SELECT distinct left(ConsumosClientesREE.CUPS,20) as CUPS,ConsumosClientesREE.Año,abonados.fechabaja, abonados." & fechaAlta & ", abonados.potenciaadscrita, Abonados.Longitud, Abonados.Latitud,Abonados.Altitud, Abonados.CodAbonado, Ciudades.CodigoINE as Municipio, Tablaprovincias.CodigoINE AS Provincia, ten.DESCRIPCION as tension, Abonados.Condabo " & _
                            "FROM abonados left JOIN  Ciudades ON abonados.Ciudad = Ciudades.codigo AND Abonados.empresa = Ciudades.empresa left JOIN " & _
                            "tablaprovincias ON tablaprovincias.[prov-emp] = Abonados.empresa AND tablaprovincias.[prov-cod] = ciudades.provincia left join " & _
                            "TENSIONSUMINISTRO ten on ten.Empresa = Abonados.empresa and ten.CODIGO = Abonados.tensión left join ConsumosClientesREE " & _
                            "On abonados.CodAbonado = ConsumosClientesREE.cliente inner join abonados as Abo1 on abonados.empresa=abo1.empresa and abonados.cups=abo1.cups " & _
                            " and abo1.codabonado=(select max(cliente) from consumosclientesree as Abo2 where año=" & Now.Year - 1 & " and Abo1.cups=abo2.cups) " & _
                            "WHERE abonados.codabonado=abo1.codabonado and ConsumosClientesREE.CUPS in (SELECT CUPS FROM dbo.ConsumosClientesREE GROUP BY Año, CUPS HAVING (Año = " & Now.Year - 1 & ")) and año = " & Now.Year - 1 & ""


            Dim cmd As New SqlCommand(sql, db)
            ' A CommandTimeout of 0 lets the query run with no time limit; the same setting is
            ' used on every command below.
            cmd.CommandTimeout = 0
            Dim da As New SqlDataAdapter(cmd)
            Dim dt As New DataTable


            da.Fill(dt)

            ' When there is no data, the method returns before the work table is dropped, so the
            ' previous contents of the table stay.
            If dt.Rows.Count = 0 Then
                MsgBox("Formulario 1_1 - No hay datos para procesar Fichero.", MsgBoxStyle.Exclamation)
                Return
            End If

            ' The DROP runs inside its own Try with an empty Catch, so the first run, when the
            ' table does not exist yet, still goes on to CREATE.
            Dim cmd1 As New SqlCommand("Drop table " & nombretabla1_1 & "", db)
            cmd1.CommandTimeout = 0
            Try
                cmd1.ExecuteNonQuery()
            Catch
            End Try
            ' The column order here matches the field order that the writer loop below writes to
            ' the file.
            cmd1.CommandText = "CREATE TABLE " & nombretabla1_1 & " (nudo nvarchar(20),x float, y float, z float, cnae nvarchar(5), equipo nvarchar(3), tarifa nvarchar(3), calidad nvarchar(2), CUPS nvarchar(22), COD_DIS nvarchar(6), municipio nvarchar(5), provincia nvarchar(2), conexion nvarchar(1), tension nvarchar(12), estado nvarchar(1), potcontratada float, potfacturada float, potadscrita float, activa float, reactiva float, año int)"
            cmd1.ExecuteNonQuery()

            ' Selecting from the freshly created, empty table gives dt1 the table's schema for
            ' building new rows.
            Dim cmd2 As New SqlCommand("Select * from " & nombretabla1_1 & "", db)
            cmd2.CommandTimeout = 0
            Dim da1 As New SqlDataAdapter(cmd2)
            Dim dt1 As New DataTable
            da1.Fill(dt1)
            Dim command As SqlCommandBuilder = New SqlCommandBuilder(da1)

            For Each row As DataRow In dt.Rows

                Dim r As DataRow
                r = dt1.NewRow
                ' nudo is always empty. x, y and z take the subscriber's longitude, latitude and
                ' altitude.
                r.Item("nudo") = ""
                r.Item("x") = row.Item("Longitud")
                r.Item("y") = row.Item("Latitud")
                r.Item("z") = row.Item("Altitud")
                r.Item("equipo") = Equipo(row.Item("CodAbonado"))
                r.Item("calidad") = zonaCalidad

                ' The query is ordered by bimlectura descending, so row 0 is the most recent 'A'
                ' billing record of the year for this CUPS. It supplies cnae, pckw_ab and the CNE
                ' tariff code.
                Dim cmd22 As New SqlCommand("select r.cups,r.cnae,r.pckw_ab,r.potenciafacturar, t.CodigoCNE as tarifa from recibografico r left join TarifasAccesoCNE t on r.empresa = t.Empresa and r.tarifa = t.Codigo where r.empresa=@empresa and r.am = 'A' and CUPS like @cups and r.añolectura = " & Now.Year - 1 & " order by r.bimlectura desc", db)


                cmd22.Parameters.Add("@abonado", SqlDbType.Int).Value = row.Item("CodAbonado")
                ' The LIKE pattern wraps the first 20 characters of the CUPS. A CUPS shorter than
                ' 20 characters makes Substring throw, and the outer Catch then ends the whole
                ' run.
                cmd22.Parameters.Add("@cups", SqlDbType.NVarChar).Value = "%" & row.Item("CUPS").ToString.Substring(0, 20) & "%"
                cmd22.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd22.CommandTimeout = 0
                Dim da22 As New SqlDataAdapter(cmd22)
                Dim dt22 As New DataTable
                da22.Fill(dt22)

                ' Without a billing record, the supply point is left out of the file.
                If dt22.Rows.Count = 0 Then
                    Continue For
                End If



                ' The subscriber's own adscrita power is used unless it is empty or "0", in which
                ' case pckw_ab from the billing record is used. For example, potenciaadscrita "0"
                ' and pckw_ab "15" give "15".
                Dim potads As String = IIf(row.Item("potenciaadscrita").ToString = "" Or row.Item("potenciaadscrita").ToString = "0", dt22.Rows(0).Item("pckw_ab").ToString, row.Item("potenciaadscrita").ToString).ToString
                r.Item("potadscrita") = IIf(potads <> "", potads, DBNull.Value)
                r.Item("CUPS") = row.Item("CUPS")

                r.Item("COD_DIS") = CodigoDistribuidora

                ' The INE municipality code is passed to getMunicipioINE when it has 5 characters,
                ' or cut to 5 when it has 6. Any other length leaves municipio null.
                If (row.Item("Municipio").ToString.Length = 5) Then
                    r.Item("municipio") = getMunicipioINE(row.Item("Municipio").ToString)
                ElseIf (row.Item("Municipio").ToString.Length = 6) Then
                    r.Item("municipio") = getMunicipioINE(row.Item("Municipio").ToString.Substring(0, 5))
                End If

                ' The province is filled only when its INE code has 5 characters, and then only
                ' the first two are kept.
                If row.Item("Provincia").ToString.Length = 5 Then
                    r.Item("provincia") = row.Item("Provincia").ToString.Substring(0, 2)
                End If

                r.Item("conexion") = "A"

                ' Tension takes the last three characters of the voltage description, parsed and
                ' divided by 1000 with three decimals. For example, "3X400" gives 400, which
                ' becomes 0.400. When parsing fails, the raw characters are stored as they are.
                Dim Tension As String = ""
                If row.Item("Tension").ToString <> "" Then
                    If row.Item("Tension").ToString.ToUpper.Contains("X") Then
                        Dim L As Integer = row.Item("Tension").ToString.Length
                        Tension = row.Item("Tension").ToString.Substring(L - 3, 3)
                        Dim Num As Double
                        If Double.TryParse(Tension, Num) Then Tension = FormatNumber(Num / 1000, 3)
                    Else
                        Tension = row.Item("Tension")
                        ' Descriptions of one or two characters are parsed whole instead of by
                        ' their last three characters.
                        If Tension.Length > 2 Then
                            Dim L = row.Item("Tension").ToString.Length
                            Tension = row.Item("Tension").ToString.Substring(L - 3, 3)
                        End If
                        Dim Num As Double
                        If Double.TryParse(Tension, Num) Then Tension = FormatNumber(Num / 1000, 3)
                    End If

                End If

                r.Item("tension") = IIf(Tension <> "", Tension, DBNull.Value)

                Dim ESTADO As String = ""

                ' Any status other than BAJA gives "0". BAJA with a termination date after 31
                ' December of the previous year also gives "0", because the point was still active
                ' during that year. BAJA with an earlier date gives "1". BAJA with no date leaves
                ' the field as an empty string.
                If row.Item("Condabo").ToString.ToUpper <> "BAJA" Then
                    ESTADO = "0"
                Else
                    If row.Item("fechabaja").ToString <> "" Then
                        If DateTime.Parse(row.Item("fechabaja").ToString) > CDate("31/12/" & Now.Year - 1) Then
                            ESTADO = "0"
                        Else
                            ESTADO = "1"
                        End If
                    End If
                End If
                r.Item("estado") = ESTADO
                r.Item("cnae") = IIf(dt22.Rows(0).Item("cnae").ToString <> "", dt22.Rows(0).Item("cnae").ToString, "")


                ' potcontratada stays null when the billing record has no pckw_ab.
                If dt22.Rows(0).Item("pckw_ab").ToString <> "" Then
                    r.Item("potcontratada") = dt22.Rows(0).Item("pckw_ab").ToString
                End If


                ' This query reads the invoiced power for periods P1 to P6 from the toll invoices
                ' joined to the billing records, latest month first.
                Dim cmd23 As New SqlCommand("select potfactp1,potfactp2,potfactp3,potfactp4,potfactp5,potfactp6 from recibografico r inner join FacturaPeaje f on r.empresa=f.empresa " & _
                                        " and r.añolectura=f.año and r.bimlectura=f.mes and r.codabonado=f.codabonado and r.numfactura=f.numfactura and r.am = 'A' where f.empresa=@empresa and CUPS like @cups and año = " & Now.Year - 1 & "  order by Mes desc", db)


                cmd23.Parameters.Add("@abonado", SqlDbType.Int).Value = row.Item("CodAbonado")
                cmd23.Parameters.Add("@cups", SqlDbType.NVarChar).Value = "%" & row.Item("CUPS").ToString.Substring(0, 20) & "%"
                cmd23.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd23.CommandTimeout = 0
                Dim da23 As New SqlDataAdapter(cmd23)
                Dim dt23 As New DataTable
                da23.Fill(dt23)

                ' Without a toll invoice, the supply point is left out of the file.
                If dt23.Rows.Count = 0 Then
                    Continue For
                End If

                ' maxpotfac is the highest of the six invoiced powers in the latest invoice, and
                ' empty periods are skipped. For example, 10, 12 and four empty values give 12. If
                ' all six are empty, it stays 0.
                Dim maxpotfac As Double = 0
                For i As Integer = 0 To 5
                    If dt23.Rows(0).Item(i).ToString <> "" Then
                        If dt23.Rows(0).Item(i) > maxpotfac Then maxpotfac = dt23.Rows(0).Item(i)
                    End If
                Next

                r.Item("potfacturada") = maxpotfac
                Dim TarContratada As String = ""
                If dt22.Rows(0).Item("tarifa").ToString <> "" Then
                    TarContratada = dt22.Rows(0).Item("tarifa").ToString
                Else
                    TarContratada = ""
                End If
                r.Item("tarifa") = TarContratada


                ' Active and reactive energy are summed over the six periods for the year. If any
                ' period sum is NULL, SQL addition makes the whole total NULL. If the LIKE matches
                ' several CUPS, only row 0 is used.
                cmd23 = New SqlCommand("SELECT cups, (SUM(ActivaP1) + SUM(ActivaP2) + SUM(ActivaP3) + SUM(ActivaP4) + SUM(ActivaP5) + SUM(ActivaP6)) AS TotalActiva , " & _
                                       " (SUM(ReactivaP1) + SUM(ReactivaP2) + SUM(ReactivaP3) + SUM(ReactivaP4) + SUM(ReactivaP5) + SUM(ReactivaP6)) as TotalReactiva FROM dbo.ConsumosClientesREE " & _
                                       "where empresa=@empresa and CUPS like @cups GROUP BY Año, CUPS HAVING (Año = " & Now.Year - 1 & ") ", db)
                cmd23.Parameters.Add("@abonado", SqlDbType.Int).Value = row.Item("CodAbonado")
                cmd23.Parameters.Add("@cups", SqlDbType.NVarChar).Value = "%" & row.Item("CUPS").ToString.Substring(0, 20) & "%"
                cmd23.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd23.CommandTimeout = 0
                da23 = New SqlDataAdapter(cmd23)
                dt23 = New DataTable
                da23.Fill(dt23)

                ' Without consumption totals, the supply point is left out of the file.
                If dt23.Rows.Count = 0 Then
                    Continue For
                End If

                ' An empty (NULL) total is stored as DBNull, so the field is written empty.
                If dt23.Rows(0).Item("TotalActiva").ToString <> "" Then
                    r.Item("activa") = dt23.Rows(0).Item("TotalActiva").ToString
                Else
                    r.Item("activa") = DBNull.Value
                End If

                If dt23.Rows(0).Item("TotalReactiva").ToString <> "" Then
                    r.Item("reactiva") = dt23.Rows(0).Item("TotalReactiva").ToString
                Else
                    r.Item("reactiva") = DBNull.Value
                End If

                r.Item("año") = Now.Year - 1

                ' A row reaches dt1 only after all three lookups have succeeded.
                dt1.Rows.Add(r)
            Next

            Dim writer As IO.StreamWriter
            ' The file is written to AppPath(True) as CIR4_2015_1_<distributor>_<year>.txt.
            ' Passing False overwrites any existing file instead of appending to it.
            writer = New IO.StreamWriter(AppPath(True) & "\CIR4_2015_1_" & CodigoDistribuidora & "_" & Now.Year - 1 & ".txt", False)

            For Each row As DataRow In dt1.Rows
                ' Each field is followed by ";". Only the last field, año, ends with a CRLF
                ' instead.
                writer.Write(IIf(row.Item("nudo").ToString <> "", row.Item("nudo").ToString, "") & ";")

                ' Each coordinate is rounded through RoundSys with 0 and printed with the "0.000"
                ' pattern. A null coordinate writes only the separator.
                If row.Item("x").ToString <> "" Then
                    writer.Write(IIf(row.Item("x").ToString <> "" Or row.Item("x") = 0, Format(RoundSys(row.Item("x"), 0), "0.000"), "") & ";")
                Else

                    writer.Write(";")
                End If
                If row.Item("y").ToString <> "" Then
                    writer.Write(IIf(row.Item("y").ToString <> "" Or row.Item("y") = 0, Format(RoundSys(row.Item("y"), 0), "0.000"), "") & ";")
                Else
                    writer.Write(";")
                End If

                If row.Item("z").ToString <> "" Then
                    writer.Write(IIf(row.Item("z").ToString <> "" Or row.Item("z") = 0, Format(RoundSys(row.Item("z"), 0), "0.000"), "") & ";")
                Else
                    writer.Write(";")
                End If

                writer.Write(IIf(row.Item("cnae").ToString <> "", row.Item("cnae").ToString, "") & ";")
                writer.Write(IIf(row.Item("equipo").ToString <> "", row.Item("equipo").ToString, "") & ";")
                writer.Write(IIf(row.Item("tarifa").ToString <> "", row.Item("tarifa").ToString, "") & ";")
                writer.Write(IIf(row.Item("calidad").ToString <> "", row.Item("calidad").ToString, "") & ";")
                writer.Write(IIf(row.Item("CUPS").ToString <> "", row.Item("CUPS").ToString, "") & ";")
                writer.Write(IIf(row.Item("COD_DIS").ToString <> "", row.Item("COD_DIS").ToString, "") & ";")
                writer.Write(IIf(row.Item("municipio").ToString <> "", row.Item("municipio").ToString, "") & ";")
                writer.Write(IIf(row.Item("provincia").ToString <> "", row.Item("provincia").ToString, "") & ";")
                writer.Write(IIf(row.Item("conexion").ToString <> "", row.Item("conexion").ToString, "") & ";")


                ' The stored tension is parsed again. A non-numeric value gives an empty field,
                ' and a numeric one is written with three decimals.
                If row.Item("tension").ToString <> "" Then
                    Dim n1 As Double
                    If Double.TryParse(row.Item("tension").ToString, n1) Then

                        writer.Write(IIf(row.Item("tension").ToString <> "", Format(Double.Parse(row.Item("tension")), "0.000"), "") & ";")
                    Else
                        writer.Write(";")
                    End If
                Else
                    writer.Write(";")
                End If

                writer.Write(IIf(row.Item("estado").ToString <> "", row.Item("estado").ToString, "") & ";")

                ' Contracted power, invoiced power, adscrita power, active energy and reactive
                ' energy are each written with three decimals, or as an empty field when null.
                If row.Item("potcontratada").ToString <> "" Then
                    writer.Write(IIf(row.Item("potcontratada").ToString <> "", Format(Double.Parse(row.Item("potcontratada")), "0.000"), "") & ";")
                Else
                    writer.Write(";")
                End If

                If row.Item("potfacturada").ToString <> "" Then
                    writer.Write(IIf(row.Item("potfacturada").ToString <> "", Format(Double.Parse(row.Item("potfacturada")), "0.000"), "") & ";")
                Else
                    writer.Write(";")
                End If

                ' The inner check on potcontratada is never reached, because this branch runs only
                ' when potadscrita is not empty.
                If row.Item("potadscrita").ToString <> "" Then
                    writer.Write(IIf(row.Item("potadscrita").ToString <> "", Format(Double.Parse(row.Item("potadscrita")), "0.000"), IIf(row.Item("potcontratada").ToString <> "", Format(Double.Parse(row.Item("potcontratada")), "0.000"), "")) & ";")
                Else
                    writer.Write(";")
                End If


                If row.Item("activa").ToString <> "" Then
                    writer.Write(IIf(row.Item("activa").ToString <> "", Format(Double.Parse(row.Item("activa")), "0.000"), "") & ";")
                Else
                    writer.Write(";")
                End If

                If row.Item("reactiva").ToString <> "" Then
                    writer.Write(IIf(row.Item("reactiva").ToString <> "", Format(Double.Parse(row.Item("reactiva")), "0.000"), "") & ";")
                Else
                    writer.Write(";")
                End If

                ' año is the last field on the line and is followed by CRLF instead of a
                ' separator.
                writer.Write(IIf(row.Item("año").ToString <> "", row.Item("año").ToString, "") & vbCrLf)
            Next

            writer.Close()

            ' The success message is shown only after every row has been written and the file
            ' closed.
            MessageBox.Show("Formulario 1 - Fichero creado correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            ' Any exception shows its message instead, whether it comes from SQL, a short CUPS,
            ' date parsing or file access. A file that was already opened may then be left with
            ' only part of its lines.
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
#End Region


End Class
