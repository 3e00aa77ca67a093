' Builds two semicolon-separated text files from the previous calendar year's data for the company
' in CodigoEmpresa. Each routine runs the same steps: query the distinct keys to report, stop with
' a warning if there are none, drop and recreate a work table, load its empty schema into a
' DataTable, fill one row per key from further queries, then write every row to a file under
' AppPath(True). The file name carries the CodigoEmpR1 code and the year. Both routines share the
' open connection db and the table names in nombretabla1bis and nombretabla2B, and any exception
' ends the routine with its message shown in an error box.
Imports System.Data.SqlClient
Imports System.IO

Partial Public Class frmGenerar82022
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the 1bis file with one line per distinct 20-character CUPS billed in recibografico
    ''' last year. Each line holds the CUPS, a CINI from getCINI, an installation month, a count of
    ''' readings, a change flag, a baja flag and the year.
    ''' </summary>
    Private Sub Formulario1bis()

        Try

            Dim Codemp As String = CodigoEmpR1(CodigoEmpresa)
            ' The year filter is Now.Year - 1, so a run in any year reports the year before it;
            ' the same expression recurs in every later query and in the año column.
            Dim sql As String = "select distinct(left(CUPS,20)) as CUPS from recibografico WHERE empresa = " & CodigoEmpresa & " AND YEAR(fecha) = " & Now.Year - 1

            Dim c1 As New SqlCommand(sql, db)
            Dim da1 As New SqlDataAdapter(c1)
            Dim dt1 As New DataTable

            da1.Fill(dt1)

            ' With no CUPS the routine returns before touching the work table, so the table from
            ' an earlier run stays as it was.
            If dt1.Rows.Count = 0 Then
                MsgBox("Formulario 1bis - No hay datos para procesar Fichero.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' The drop has its own empty catch so that a missing table on a first run does not
            ' stop the routine; the CREATE below reuses the same command object.
            Dim c2 As New SqlCommand("Drop table " & nombretabla1bis & "", db)
            Try
                c2.ExecuteNonQuery()
            Catch ex As Exception

            End Try

            c2.CommandText = "CREATE TABLE " & nombretabla1bis & " (" _
            & "CUPS nvarchar(22)," _
            & "CINI nvarchar(8), instalacion nvarchar(10), lecturas float, cambio nvarchar(1), baja nvarchar(1), año int)"

            c2.ExecuteNonQuery()

            Dim select0 As New SqlCommand("Select * from " & nombretabla1bis & "", db)
            Dim da0 As New SqlDataAdapter(select0)
            Dim dt0 As New DataTable

            ' Filling from the newly created table yields an empty DataTable with its columns, so
            ' NewRow gives rows shaped like the table, which the loop fills and the file writer
            ' reads back.
            da0.Fill(dt0)
            Dim cb0 As New SqlCommandBuilder(da0)

            For Each r1 As DataRow In dt1.Rows
                Dim row0 As DataRow = dt0.NewRow()

                ' Joins each receipt to its subscriber, and to a historical subscriber row with
                ' cambiotd = 1 whose fechatraspaso is after the receipt date. It also joins the
                ' meter, rental, peaje tariff, supply voltage and meter brand. The CASE on
                ' isnull([abonados historico].empresa,0) picks the historical acfactura and tariff
                ' when such a row joined, and the current ones otherwise. abonados.empresa -
                ' abonados.empresa + 1 always evaluates to 1, so only meters with tipoaparato and
                ' claseaparato 1 join. The column named by fechaAlta becomes Ainstalacion.
                Dim sql2 As Object = "SELECT distinct left(recibografico.CUPS,20) as CUPS,m.descripcion,con.telefono, abonados.codabonado,(case isnull([abonados historico].empresa,0) when 0 then Abonados.acfactura else [abonados historico].acfactura end) as Acfactura, AD, ten.Fases as fases, alq.PrecioActual as alquiler, Abonados.PCKW_AB as potencia, con.numeroserie, tar.Descripcion as tarifa, Abonados." & fechaAlta & " as Ainstalacion, (case isdate(con.instal) when 0 then '' else con.instal end) as Cinstalacion,isnull(con.situaciontg,0) as SituacionTG " _
                             & " FROM recibografico left join abonados " _
                             & "on recibografico.empresa=abonados.empresa and recibografico.codabonado=abonados.codabonado left join [abonados historico] " _
                             & "on recibografico.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and recibografico.codabonado=[abonados historico].codabonado and recibografico.fecha<[abonados historico].fechatraspaso  left join contadores con on Abonados.empresa = con.empresa " _
                             & "and con.abonado = Abonados.CodAbonado  and abonados.empresa - abonados.empresa +1 = con.tipoaparato and abonados.empresa - abonados.empresa +1 = con.claseaparato " _
                             & " left join [TIPOS Alquiler] alq on Abonados.empresa = alq.Empresa and Abonados.TAlqReac = alq.CodAlquiler  left join EstructuraTarifasPeajes tar on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end) = tar.Empresa and (case isnull([abonados historico].empresa,0) " _
                             & "when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end) = tar.Tarifa   left join TENSIONSUMINISTRO ten on ten.Empresa = Abonados.empresa and ten.CODIGO = Abonados.tensión left join marcas m on con.marca = m.codigo " _
                             & " WHERE recibografico.Empresa= " & CodigoEmpresa & " and left(recibografico.cups,20) = @cups AND YEAR(recibografico.fecha) = " & Now.Year - 1 _
                             & " group by abonados.codabonado, (case isnull([abonados historico].empresa,0) when 0 then Abonados.acfactura else [abonados historico].acfactura end), AD, recibografico.cups,m.descripcion,con.telefono, ten.Fases, alq.PrecioActual, Abonados.PCKW_AB, con.numeroserie, tar.Descripcion, con.instal, abonados." & fechaAlta & ",isnull(con.situaciontg,0) "


                Dim c As New SqlCommand(CType(sql2, String), db)
                ' Only the CUPS is passed as a parameter; company and year are built into the
                ' text.
                c.Parameters.Add("@cups", SqlDbType.NVarChar).Value = r1("CUPS")
                Dim da As New SqlDataAdapter(c)
                Dim dt As New DataTable

                da.Fill(dt)

                ' A NULL CUPS matches no row and is left out.
                If dt.Rows.Count = 0 Then Continue For
                row0("CUPS") = r1("CUPS")
                ' Only the first result row feeds getCINI and the later lookups, even when several
                ' subscribers or meters share the CUPS. SituacionTG goes through CInt, so a
                ' non-numeric value throws and ends the whole run in the outer catch.
                row0("CINI") = getCINI(dt.Rows(0)("alquiler").ToString, dt.Rows(0)("potencia").ToString, dt.Rows(0)("tarifa").ToString, dt.Rows(0)("numeroserie").ToString, dt.Rows(0)("fases").ToString, dt.Rows(0)("Acfactura").ToString, dt.Rows(0)("AD").ToString, dt.Rows(0)("descripcion").ToString, dt.Rows(0)("Telefono").ToString, CInt(dt.Rows(0)("SituacionTG").ToString))

                Dim instalac As String = ""
                Dim lecturas As String = ""
                Dim myDate As DateTime


                ' The meter's instal date is used when it parses and is earlier than the first of
                ' January of the current year; a later one is replaced by Ainstalacion. An empty
                ' instal falls back to Ainstalacion, while a non-empty but unparseable one leaves
                ' the field empty, as does an unparseable Ainstalacion.
                If dt.Rows(0)("Cinstalacion").ToString <> "" Then

                    If DateTime.TryParse(dt.Rows(0)("Cinstalacion").ToString, myDate) Then
                        ' CDate builds the first of January of the current year, which reads the
                        ' same under day-first or month-first culture settings.
                        If DateTime.Parse(dt.Rows(0)("Cinstalacion")) >= CDate("01/01/" & Now.Year) Then
                            If DateTime.TryParse(dt.Rows(0)("Ainstalacion").ToString, myDate) Then
                                instalac = myDate.ToString("MM/yyyy")
                            End If
                        Else
                            If DateTime.TryParse(dt.Rows(0)("Cinstalacion").ToString, myDate) Then
                                instalac = myDate.ToString("MM/yyyy")
                            End If
                        End If
                    End If
                Else

                    If DateTime.TryParse(dt.Rows(0)("Ainstalacion").ToString, myDate) Then
                        instalac = myDate.ToString("MM/yyyy")
                    End If
                End If


                ' COUNT(*) without GROUP BY returns exactly one row, which is why dd.Rows(0) is
                ' read later without a check; a subscriber with no readings gets 0.
                Dim select2 As New SqlCommand("SELECT count(*) as lecturas " _
                                              & "FROM lecturas WHERE EMPRESA = @empresa AND añolectura = " & Now.Year - 1 & " And codabonado = @abonado ", db)

                ' CodAbonado comes from the first joined row; if no subscriber joined it is
                ' DBNull, the comparison matches nothing and the count is 0.
                select2.Parameters.Add("@abonado", SqlDbType.Int).Value = dt.Rows(0)("CodAbonado")
                select2.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                select2.CommandTimeout = 0
                Dim adapter2 As New SqlDataAdapter(select2)
                Dim dd As New DataTable()
                adapter2.Fill(dd)

                ' These rows are used only for their count: when the subscriber has no receipt
                ' last year the lookup is retried by CUPS below, and the CUPS is skipped when that
                ' finds nothing either.
                Dim select9 As New SqlCommand("Select r.CUPS, r.cnae, r.pckw_ab, r.potenciafacturar, t.CodigoCNE As tarifa from recibografico r left join TarifasAccesoCNE t On r.empresa = t.Empresa " _
                 & " And r.tarifa = t.Codigo where r.empresa=@empresa And CodAbonado=@abonado And year(fecha) = " & Now.Year - 1 & "  order by r.bimlectura desc", db)

                select9.Parameters.Add("@abonado", SqlDbType.Int).Value = dt.Rows(0)("CodAbonado")
                select9.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                select9.CommandTimeout = 0
                Dim adapter9 As New SqlDataAdapter(select9)
                Dim dd9 As New DataTable()
                adapter9.Fill(dd9)

                If dd9.Rows.Count = 0 Then
                    select9 = New SqlCommand("Select r.CUPS, r.cnae,r.pckw_ab,r.potenciafacturar, t.CodigoCNE As tarifa from recibografico r left join TarifasAccesoCNE t On r.empresa = t.Empresa " _
                     & " And r.tarifa = t.Codigo where r.empresa=@empresa And left(CUPS,20)=@cups And year(fecha) = " & Now.Year - 1 & "  order by r.bimlectura desc", db)

                    select9.Parameters.Add("@cups", SqlDbType.NVarChar).Value = r1("CUPS").ToString
                    select9.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                    select9.CommandTimeout = 0
                    adapter9 = New SqlDataAdapter(select9)
                    Dim dt9 As New DataTable()
                    adapter9.Fill(dt9)

                    If dt9.Rows.Count = 0 Then
                        ' Skipping here happens before row0 is added, so the CUPS produces no line
                        ' in the file.
                        Continue For
                    End If

                End If


                Dim select10 As New SqlCommand("Select potfactp1,potfactp2,potfactp3,potfactp4,potfactp5,potfactp6 from recibografico r inner join FacturaPeaje f On r.empresa=f.empresa  " _
                                  & "And r.añolectura=f.año And r.bimlectura=f.mes And r.codabonado=f.codabonado And r.numfactura=f.numfactura where f.empresa=@empresa And left(CUPS,20) = @cups And year(fecha) = " & Now.Year - 1 & " order by Mes desc", db)

                select10.Parameters.Add("@cups", SqlDbType.NVarChar).Value = r1("CUPS").ToString
                select10.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                select10.CommandTimeout = 0
                Dim adapter10 As New SqlDataAdapter(select10)
                Dim dt10 As New DataTable()
                adapter10.Fill(dt10)


                ' lecturas is a float column, so the count is stored as a number and later written
                ' with three decimals.
                row0("instalacion") = instalac
                row0("lecturas") = dd.Rows(0)("lecturas")

                ' baja becomes 1 when the subscriber has at least one OrdenesClientes entry of
                ' tipo 10 whose FechaCierre falls in last year, and 0 otherwise.
                Dim select3 As New SqlCommand("Select * from OrdenesClientes where Empresa = " & CodigoEmpresa & " And tipo = 10 And year(FechaCierre) = " & Now.Year - 1 & " And Abonado = @abonado", db)
                select3.Parameters.Add("@abonado", SqlDbType.Int).Value = dt.Rows(0)("codabonado")
                Dim adapter3 As New SqlDataAdapter(select3)
                Dim dt3 As New DataTable()
                adapter3.Fill(dt3)

                If dt3.Rows.Count > 0 Then
                    row0("baja") = "1"
                Else
                    row0("baja") = "0"
                End If


                ' cambio becomes 1 when last year's receipts for the CUPS show more than one
                ' distinct NombreAbonado, so two holder names give 1 and a single name gives 0.
                select3 = New SqlCommand("Select distinct NombreAbonado from ReciboGrafico where Empresa = " & CodigoEmpresa & " And year(fecha) = " & Now.Year - 1 & " And left(cups,20) = @CUPS", db)
                select3.Parameters.Add("@CUPS", SqlDbType.NVarChar).Value = r1("CUPS").ToString
                adapter3 = New SqlDataAdapter(select3)
                dt3 = New DataTable()
                adapter3.Fill(dt3)

                If dt3.Rows.Count > 1 Then
                    row0("cambio") = "1"
                Else
                    row0("cambio") = "0"
                End If

                row0("año") = Now.Year - 1


                dt0.Rows.Add(row0)
            Next

            ' The False argument makes StreamWriter overwrite an existing file of the same name
            ' instead of appending.
            Dim sw As New StreamWriter(AppPath(True) & "\CIR4_2015_1bis_" & Codemp & "_" & Now.Year - 1 & ".txt", False)

            For Each r0 As DataRow In dt0.Rows
                ' Each row becomes CUPS;CINI;instalacion;lecturas;cambio;baja;año and a newline;
                ' empty or DBNull values turn into empty fields, so every line keeps seven fields.
                sw.Write(IIf(r0("CUPS").ToString <> "", r0("CUPS").ToString, "") & ";")
                sw.Write(IIf(r0("CINI").ToString <> "", r0("CINI").ToString, "") & ";")
                sw.Write(IIf(r0("instalacion").ToString <> "", r0("instalacion").ToString, "") & ";")
                If r0("lecturas").ToString <> "" Then
                    ' Format follows the current culture, so a count of 12 is written as 12.000 or
                    ' 12,000 depending on the decimal separator.
                    sw.Write(IIf(r0("lecturas").ToString <> "", Format(Double.Parse(r0("lecturas")), "0.000"), "") & ";")
                Else
                    sw.Write(";")
                End If
                sw.Write(IIf(r0("cambio").ToString <> "", r0("cambio").ToString, "") & ";")
                sw.Write(IIf(r0("baja").ToString <> "", r0("baja").ToString, "") & ";")
                sw.Write(IIf(r0("año").ToString <> "", r0("año").ToString, "") & vbNewLine)
            Next

            sw.Close()
            MessageBox.Show("Formulario 1bis - Fichero creado correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            ' Any failure, including the CREATE TABLE or a file write, surfaces only as this
            ' message.
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try


    End Sub
    ''' <summary>
    ''' Builds the 2B file. It lists the company code with municipality and province codes from last
    ''' year's ImpuestoMunicipalFacturas, or writes one line with only the company code when
    ''' rbDiferenciado is not checked.
    ''' </summary>
    Private Sub Formulario2B()
        Try
            Dim Codemp As String = CodigoEmpR1(CodigoEmpresa)
            ' Returns distinct pairs of municipio and provincia INE codes reached through Ciudades
            ' and Tablaprovincias. The left joins keep invoices whose town or province has no
            ' match, and those give NULL codes.
            Dim sql As String = "Select distinct c.CodigoINE As municipio, p.CodigoINE As provincia from ImpuestoMunicipalFacturas i " _
                                & " left join Ciudades c On i.Empresa = c.Empresa And i.Poblacion = c.codigo " _
                                & " left join Tablaprovincias p On c.empresa = p.[prov-emp] And p.[prov-cod] = c.Provincia " _
                                & " where i.Empresa = " & CodigoEmpresa & " And Año = " & Now.Year - 1 & " "

            Dim c1 As New SqlCommand(sql, db)
            Dim da1 As New SqlDataAdapter(c1)
            Dim dt1 As New DataTable

            da1.Fill(dt1)

            ' This check runs before the option button is read, so even the single
            ' undifferentiated line requires at least one invoice last year.
            If dt1.Rows.Count = 0 Then
                MsgBox("Formulario 2B - No hay datos para procesar Fichero.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            Dim c2 As New SqlCommand("Drop table " & nombretabla2B & "", db)
            Try
                c2.ExecuteNonQuery()
            Catch ex As Exception

            End Try

            c2.CommandText = "CREATE TABLE " & nombretabla2B & " (" _
            & "Mercado nvarchar(6)," _
            & "COD_DIS nvarchar(6), municipio nvarchar(4), provincia nvarchar(2))"

            c2.ExecuteNonQuery()

            Dim select0 As New SqlCommand("Select * from " & nombretabla2B & "", db)
            Dim da0 As New SqlDataAdapter(select0)
            Dim dt0 As New DataTable

            da0.Fill(dt0)
            Dim cb0 As New SqlCommandBuilder(da0)

            ' With rbDiferenciado checked, each distinct pair becomes its own line.
            If rbDiferenciado.Checked = True Then
                For Each r1 As DataRow In dt1.Rows
                    Dim sql2 As String = "Select round(sum(i.Impuesto),2) As impuesto from ImpuestoMunicipalFacturas i " _
                                        & " left join Ciudades c On i.Empresa = c.Empresa And i.Poblacion = c.codigo " _
                                        & " left join Tablaprovincias p On c.empresa = p.[prov-emp] And p.[prov-cod] = c.Provincia " _
                                        & " where i.Empresa = " & CodigoEmpresa & " And Año = " & Now.Year - 1 & " And c.CodigoINE = @municipio And p.CodigoINE = @provincia "

                    Dim c2b As New SqlCommand(sql2, db)
                    c2b.Parameters.Add("@municipio", SqlDbType.NVarChar).Value = r1("municipio")
                    c2b.Parameters.Add("@provincia", SqlDbType.NVarChar).Value = r1("provincia")
                    Dim da2b As New SqlDataAdapter(c2b)
                    Dim dt2b As New DataTable

                    da2b.Fill(dt2b)

                    ' An aggregate with no GROUP BY returns one row even when nothing matches, so
                    ' this test passes for every pair, including pairs with NULL codes.
                    If dt2b.Rows.Count > 0 Then
                        Dim row0 As DataRow = dt0.NewRow()
                        row0("COD_DIS") = Codemp

                        ' A 5-character municipio goes to getMunicipioINE whole, while a
                        ' 6-character one is cut to its first 5, so 123456 becomes 12345. Any
                        ' other length, including a NULL code, leaves municipio unset and written
                        ' as an empty field.
                        If r1("municipio").ToString.Length = 5 Then
                            row0("municipio") = getMunicipioINE(r1("municipio").ToString)
                        ElseIf r1("municipio").ToString.Length = 6 Then
                            row0("municipio") = getMunicipioINE(r1("municipio").ToString.Substring(0, 5))
                        End If

                        ' Provincia keeps its first two characters, so 123 becomes 12; a shorter
                        ' or NULL code leaves the field empty.
                        If r1("provincia").ToString.Length >= 2 Then
                            row0("provincia") = r1("provincia").ToString.Substring(0, 2)
                        End If
                        dt0.Rows.Add(row0)
                    End If
                Next
            Else
                ' Sums over all of last year's invoices for the company. This again returns
                ' exactly one row, so exactly one line is written with COD_DIS and empty municipio
                ' and provincia.
                Dim sql2 As String = "Select round(sum(i.Impuesto),2) As impuesto from ImpuestoMunicipalFacturas i " _
                                    & " left join Ciudades c On i.Empresa = c.Empresa And i.Poblacion = c.codigo " _
                                    & " left join Tablaprovincias p On c.empresa = p.[prov-emp] And p.[prov-cod] = c.Provincia " _
                                    & " where i.Empresa = " & CodigoEmpresa & " And Año = " & Now.Year - 1 & ""

                Dim c2b As New SqlCommand(sql2, db)
                Dim da2b As New SqlDataAdapter(c2b)
                Dim dt2b As New DataTable

                da2b.Fill(dt2b)

                If dt2b.Rows.Count > 0 Then
                    Dim row0 As DataRow = dt0.NewRow()
                    row0("COD_DIS") = Codemp
                    row0("municipio") = ""
                    row0("provincia") = ""
                    dt0.Rows.Add(row0)
                End If
            End If

            ' Overwrites any existing file of this name, built from the fixed 2B tag, the company
            ' code and the year.
            Dim sw As New StreamWriter(AppPath(True) & "\CIR4_2015_2B_" & Codemp & "_" & Now.Year - 1 & ".txt", False)

            For Each r0 As DataRow In dt0.Rows

                ' The leading semicolon stands for the Mercado column, which no step fills, so
                ' each line reads ;COD_DIS;municipio;provincia.
                sw.Write(";")
                sw.Write(IIf(r0("COD_DIS").ToString <> "", r0("COD_DIS").ToString, "") & ";")
                sw.Write(IIf(r0("municipio").ToString <> "", r0("municipio").ToString, "") & ";")
                sw.Write(IIf(r0("provincia").ToString <> "", r0("provincia").ToString, "") & vbNewLine)

            Next

            sw.Close()
            MessageBox.Show("Formulario 2B - Fichero creado correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            ' As in Formulario1bis, any failure, including the drop-and-create or the file write,
            ' surfaces only as this message.
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try

    End Sub

End Class
