' Builds semicolon-separated text files for four forms (1, 1bis, 11 and 26D), one per checked box,
' mostly from the company's previous-year data, and writes them to the application folder. The
' generate button first checks that MunicipiosINE has rows, then starts one BackgroundWorker per
' checked form. When form 1 is checked, a quality-zone panel appears first and every worker starts
' from its continue button, because form 1 stamps the chosen zone on each row. Each FormularioX
' method queries its source rows, recreates a work table named for the user only to borrow its
' column layout, fills that DataTable row by row with helper lookups, and writes every row with
' empty values rendered as NULL. A separate button reloads MunicipiosINE from a spreadsheet, and
' getMunicipioINE reads that table.
Imports System.IO

Public Class frmGenerar42014
    ''' <summary>
    ''' Work-table names, set on load with CodigoUsuario appended so each user code gets its own
    ''' tables. Each FormularioX drops and recreates its table on every run.
    ''' </summary>
    Dim nombretabla1 As String
    Dim nombretabla1bis As String
    Dim nombretabla11 As String
    Dim nombretabla26D As String
    ''' <summary>
    ''' Zone code chosen on the panel (U, SU, RC or RD). Formulario1 copies it into every row, so it
    ''' must be set before bgf1 starts. If no option is checked, it keeps its earlier value, which
    ''' is Nothing on the first run.
    ''' </summary>
    Dim zonaCalidad As String
    Dim txtAyuda As String
    ''' <summary>
    ''' A new worker is created for each run. Because the fields are WithEvents, assigning an
    ''' instance attaches the DoWork and RunWorkerCompleted handlers declared with Handles. Those
    ''' handlers run the matching FormularioX and hide its loading indicator.
    ''' </summary>
    Friend WithEvents bgf1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgf1bis As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgf11 As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgf26D As System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' The names depend on CodigoUsuario at load time. The FormularioX methods read them later, so
    ''' the form must load before any generation.
    ''' </summary>
    Private Sub frmGenerar42014_Load(sender As Object, e As EventArgs) Handles Me.Load
        nombretabla1 = "TmpInformacionGEO1" + CodigoUsuario
        nombretabla1bis = "TmpInformacionGEO1bis" + CodigoUsuario
        nombretabla11 = "TmpInformacionGEO11" + CodigoUsuario
        nombretabla26D = "TmpInformacionGEO26" + CodigoUsuario
    End Sub

    Private Sub btnGenerar_Click(sender As Object, e As EventArgs) Handles btnGenerar.Click
        ' Any runtime error here shows its description, and Resume Next carries on with the
        ' statement after the one that failed.
        On Error GoTo L0

        ' With no form checked there is nothing to generate.
        If chkF1.Checked = False And chkF1bis.Checked = False And chkF11.Checked = False And chkF26D.Checked = False Then
            Exit Sub
        End If


        ' getMunicipioINE needs MunicipiosINE to hold rows. Passing True makes the check show its
        ' own message when the table is empty or cannot be read.
        If Not comprobarTablaMunicipios(True) Then
            Exit Sub
        End If


        ' Form 1 needs a zone first, so this branch only shows the panel, and
        ' btnContinuarZonaCalidad_Click later starts form 1 with the other checked forms. Without
        ' form 1, every other checked form starts here at once, each on its own worker and running
        ' in parallel.
        If chkF1.Checked Then
            pnlZonaCalidad.Location = New System.Drawing.Point(205, 77)
            pnlZonaCalidad.Visible = True
            pnlZonaCalidad.BringToFront()
        Else
            If chkF1bis.Checked Then
                cargando1bis.Visible = True
                bgf1bis = New System.ComponentModel.BackgroundWorker
                bgf1bis.RunWorkerAsync()
            End If

            If chkF11.Checked Then
                cargando11.Visible = True
                bgf11 = New System.ComponentModel.BackgroundWorker
                bgf11.RunWorkerAsync()
            End If

            If chkF26D.Checked Then
                cargando26D.Visible = True
                bgf26D = New System.ComponentModel.BackgroundWorker
                bgf26D.RunWorkerAsync()
            End If
        End If

        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub Formulario1()
        Try


            ' Distributor code, used in every row and in the file name. It is "R1-" when the
            ' company has no oficio.
            Dim CodigoDistribuidora As String = CodigoEmpR1(CodigoEmpresa)

            ' Selects subscribers active at some point in the previous calendar year: dropped on
            ' or after 1 January of that year or never, and registered on or before 31 December of
            ' it or with no date. The year is concatenated into day/month/year text. DISTINCT
            ' removes identical rows produced by the three left joins.
            Dim sSql As String = "SELECT distinct Abonados.CodAbonado,abonados.fechabaja, abonados.fechaalta, abonados.potenciaadscrita, " &
                        " Abonados.Longitud, Abonados.Latitud, Abonados.CUPS, Ciudades.CodigoINE as Municipio, " &
                        " Tablaprovincias.CodigoINE AS Provincia, ten.DESCRIPCION as tension, Abonados.Condabo " &
                        " FROM abonados " &
                        " left JOIN  Ciudades ON abonados.Ciudad = Ciudades.codigo AND Abonados.empresa = Ciudades.empresa " &
                        " left JOIN tablaprovincias ON tablaprovincias.[prov-emp] = Abonados.empresa AND tablaprovincias.[prov-cod] = ciudades.provincia " &
                        " left join TENSIONSUMINISTRO ten on ten.Empresa = Abonados.empresa and ten.CODIGO = Abonados.tensión " &
                        " WHERE Abonados.Empresa=@empresa and (abonados.fechabaja >= '01/01/" & Now.Year - 1 & "' or abonados.fechabaja is null) " &
                        " and (fechaalta <= '31/12/" & Now.Year - 1 & "' or fechaalta is null)"


            Dim comando As New SqlClient.SqlCommand(sSql, db)
            comando.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            ' A timeout of 0 lets the command run without a limit. The per-subscriber queries
            ' below use the same setting.
            comando.CommandTimeout = 0
            Dim adaptador As New SqlClient.SqlDataAdapter(comando)
            Dim Tabla As New DataTable
            adaptador.Fill(Tabla)

            ' An empty result stops here with a warning, before any table is dropped or file
            ' written.
            If Tabla.Rows.Count() = 0 Then
                MsgBox("Formulario 1 - No hay datos para procesar Fichero.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' The drop fails when the table does not exist yet. That error is swallowed, so the
            ' create below starts from a new, empty table either way.
            Dim sSql1 As String = "Drop table " & nombretabla1 & ""
            Dim comando1 As New SqlClient.SqlCommand(sSql1, db)
            comando1.CommandTimeout = 0
            Try
                comando1.ExecuteNonQuery()
            Catch ex As Exception

            End Try
            comando1.CommandText = "CREATE TABLE " & nombretabla1 & " (nudo nvarchar(20),x float, y float, cnae nvarchar(5), " &
                "equipo nvarchar(3), tarifa nvarchar(3), calidad nvarchar(2), CUPS nvarchar(22), COD_DIS nvarchar(6), " &
                "municipio nvarchar(5), provincia nvarchar(2), conexion nvarchar(1), tension nvarchar(12), estado nvarchar(1), " &
                "potcontratada float, potfacturada float, potadscrita float, activa float, reactiva float, año int)"
            comando1.ExecuteNonQuery()

            ' The new table is empty, so this fill only gives Tabla1 the columns and types of the
            ' work table. Values assigned below, such as power held as text, are converted to
            ' those column types when stored.
            Dim comando2 As New SqlClient.SqlCommand("Select * from " & nombretabla1 & "", db)
            comando2.CommandTimeout = 0
            Dim adaptador1 As New SqlClient.SqlDataAdapter(comando2)
            Dim Tabla1 As New DataTable
            adaptador1.Fill(Tabla1)

            Dim MiCB1 As New SqlClient.SqlCommandBuilder(adaptador1)

            ' Each subscriber costs up to four extra queries: meter, recibografico, latest
            ' FacturaPeaje row and FacturaPeaje totals, plus the MunicipiosINE lookup. The row is
            ' added to Tabla1 only when the subscriber has both a recibografico row and a
            ' FacturaPeaje row for the previous year with am = 'A'. Other subscribers do not
            ' appear in the file.
            For Each row As DataRow In Tabla.Rows
                Dim rowrecibo1 As DataRow = Tabla1.NewRow()

                ' Nudo is stored as empty text, which the writer turns into NULL.
                rowrecibo1.Item("nudo") = ""
                rowrecibo1.Item("x") = row.Item("Longitud")
                rowrecibo1.Item("y") = row.Item("Latitud")
                rowrecibo1.Item("equipo") = Equipo(row.Item("CodAbonado"))
                rowrecibo1.Item("calidad") = zonaCalidad
                ' Empty or "0" power becomes DBNull and is written as NULL. Any other value stays
                ' as text and is converted by the float column.
                rowrecibo1.Item("potadscrita") = IIf((row.Item("potenciaadscrita").ToString = "" Or row.Item("potenciaadscrita").ToString = "0"), DBNull.Value, row.Item("potenciaadscrita").ToString)
                rowrecibo1.Item("CUPS") = row.Item("CUPS")
                rowrecibo1.Item("COD_DIS") = CodigoDistribuidora
                ' Codes of 5 characters are used as they are, and 6-character ones are cut to
                ' their first 5. Any other length leaves municipio DBNull, which is written as
                ' NULL.
                If (row.Item("Municipio").ToString.Length = 5) Then
                    rowrecibo1.Item("municipio") = getMunicipioINE(row.Item("Municipio").ToString)
                ElseIf row.Item("Municipio").ToString.Length = 6 Then
                    rowrecibo1.Item("municipio") = getMunicipioINE(row.Item("Municipio").ToString.Substring(0, 5))
                End If

                ' Only a 5-character province code yields a value, taken from its first two
                ' characters. Otherwise the field stays NULL.
                If (row.Item("Provincia").ToString.Length = 5) Then
                    rowrecibo1.Item("provincia") = row.Item("Provincia").ToString.Substring(0, 2)
                End If

                rowrecibo1.Item("conexion") = "A"

                ' The description is reduced to a number divided by 1000 with three decimals. With
                ' an X in it, the last three characters are taken, so "3X400" gives "400", then
                ' 0.4, formatted as "0.400" with the current culture's separator. Without X, text
                ' longer than two characters is also cut to its last three, so "230" gives 0.230,
                ' while "20" stays whole and gives 0.020. Text that does not parse is kept as it
                ' is, and the writer's TryParse later turns it into NULL.
                Dim tension As String = ""
                If row.Item("Tension").ToString <> "" Then
                    If row.Item("Tension").ToString.ToUpper.Contains("X") Then
                        Dim num As Integer = row.Item("Tension").ToString.Length()
                        tension = row.Item("Tension").ToString.Substring(num - 3, 3)
                        Dim numero As Double
                        If Double.TryParse(tension, numero) Then
                            tension = FormatNumber(numero / 1000, 3)
                        End If
                    Else
                        tension = row.Item("Tension")
                        If tension.Length > 2 Then
                            Dim num As Integer = row.Item("Tension").ToString.Length()
                            tension = row.Item("Tension").ToString.Substring(num - 3, 3)
                        End If
                        Dim numero As Double
                        If Double.TryParse(tension, numero) Then
                            tension = FormatNumber(numero / 1000, 3)
                        End If
                    End If
                End If
                ' IIf evaluates both branches; an empty result stores DBNull.
                rowrecibo1.Item("tension") = IIf(tension <> "", tension, DBNull.Value)

                ' estado is "0" for any subscriber whose condition is not BAJA. It is "1" for a
                ' BAJA subscriber dropped on or before 31 December of the previous year. It stays
                ' empty, and is written as NULL, for a BAJA subscriber with no drop date or a
                ' later one. The text on the right is converted to a date for the comparison.
                Dim estado As String = ""
                If row.Item("Condabo").ToString.ToUpper <> "BAJA" Then
                    estado = "0"
                Else
                    If row.Item("fechabaja").ToString <> "" Then
                        If DateTime.Parse(row.Item("fechabaja").ToString) <= "31/12/" & Now.Year - 1 Then
                            estado = "1"
                        End If
                    End If

                End If

                rowrecibo1.Item("estado") = estado

                ' Previous-year recibografico rows with am = 'A', highest bimlectura first. Only
                ' row 0 is read, and it supplies cnae, contracted power and the tariff code.
                Dim sSql2 As String = "select r.codabonado,r.cnae,r.pckw_ab,r.potenciafacturar, t.CodigoCNE as tarifa from recibografico r " &
                    "left join TarifasAccesoCNE t on r.empresa = t.Empresa and r.tarifa = t.Codigo " &
                    "where r.empresa=@empresa and r.codabonado=@abonado and r.añolectura = " & Now.Year - 1 & " and r.am = 'A' order by r.bimlectura desc"
                Dim comando3 As New SqlClient.SqlCommand(sSql2, db)
                comando3.Parameters.Add("@abonado", SqlDbType.Int).Value = row.Item("CodAbonado")
                comando3.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                comando3.CommandTimeout = 0
                Dim adaptador2 As New SqlClient.SqlDataAdapter(comando3)
                Dim Tabla2 As New DataTable
                adaptador2.Fill(Tabla2)

                ' Without a recibografico row the subscriber is skipped entirely.
                If Tabla2.Rows.Count() = 0 Then
                    ':::that's life
                Else
                    ' A missing cnae is stored as the literal text NULL, not as DBNull.
                    rowrecibo1.Item("cnae") = IIf(Tabla2.Rows(0).Item("cnae").ToString <> "", Tabla2.Rows(0).Item("cnae").ToString, "NULL")
                    If (Tabla2.Rows(0).Item("pckw_ab").ToString <> "") Then
                        rowrecibo1.Item("potcontratada") = Tabla2.Rows(0).Item("pckw_ab").ToString
                    End If


                    ' Previous-year FacturaPeaje rows, newest month first. Only the first row is
                    ' used, and without any row the subscriber is left out of the file.
                    Dim sSql3 As String = "select potfactp1,potfactp2,potfactp3,potfactp4,potfactp5,potfactp6 from FacturaPeaje where empresa=@empresa " &
                        "and codabonado=@abonado and año = " & Now.Year - 1 & " and am='A' order by Mes desc"
                    Dim comando4 As New SqlClient.SqlCommand(sSql3, db)
                    comando4.Parameters.Add("@abonado", SqlDbType.Int).Value = row.Item("CodAbonado")
                    comando4.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                    comando4.CommandTimeout = 0
                    Dim adaptador3 As New SqlClient.SqlDataAdapter(comando4)
                    Dim Tabla3 As New DataTable
                    adaptador3.Fill(Tabla3)

                    If Tabla3.Rows.Count() = 0 Then

                    Else
                        ' Billed power is the largest of the six period values in the newest
                        ' month, and empty periods are skipped. For example, 3.3, 4.6 and four
                        ' empty periods give 4.6; all empty gives 0.
                        Dim potmax As Double = 0
                        For i As Integer = 0 To 5
                            If Tabla3.Rows(0).Item(i).ToString <> "" Then
                                If Tabla3.Rows(0).Item(i) > potmax Then
                                    potmax = Tabla3.Rows(0).Item(i)
                                End If
                            End If
                        Next
                        rowrecibo1.Item("potfacturada") = potmax

                        ' The tariff is filled only on this path, after both the recibografico and
                        ' FacturaPeaje checks have passed.
                        Dim tarifa As String = ""
                        If Tabla2.Rows(0).Item("tarifa").ToString <> "" Then
                            tarifa = Tabla2.Rows(0).Item("tarifa").ToString
                        Else
                            tarifa = "NULL" 'es obligatorio asi q hay q meter algo
                        End If
                        rowrecibo1.Item("tarifa") = tarifa

                        ' Yearly active and reactive totals across all six periods and all months.
                        ' A month with any NULL period adds nothing, because the addition yields
                        ' NULL and SUM skips it. SUM without GROUP BY always returns one row, so
                        ' the Else branch is taken, and totals with no usable month come back
                        ' empty and are stored as DBNull.
                        Dim sSql4 As String = "select sum(totconsumop1+totconsumop2+totconsumop3+totconsumop4+totconsumop5+totconsumop6) as TotalActiva, " &
                                " sum(totconsumoreacp1+totconsumoreacp2+totconsumoreacp3+totconsumoreacp4+totconsumoreacp5+totconsumoreacp6) as TotalReactiva " &
                                " from facturapeaje where empresa=@empresa and codabonado=@abonado and año = " & Now.Year - 1 & " and am='A' "
                        Dim comando5 As New SqlClient.SqlCommand(sSql4, db)
                        comando5.Parameters.Add("@abonado", SqlDbType.Int).Value = row.Item("CodAbonado")
                        comando5.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                        comando5.CommandTimeout = 0
                        Dim adaptador4 As New SqlClient.SqlDataAdapter(comando5)
                        Dim Tabla4 As New DataTable
                        adaptador4.Fill(Tabla4)

                        If Tabla4.Rows.Count() = 0 Then

                        Else
                            If Tabla4.Rows(0).Item("TotalActiva").ToString <> "" Then
                                rowrecibo1.Item("activa") = Tabla4.Rows(0).Item("TotalActiva").ToString
                            Else
                                rowrecibo1.Item("activa") = DBNull.Value
                            End If

                            If Tabla4.Rows(0).Item("TotalReactiva").ToString <> "" Then
                                rowrecibo1.Item("reactiva") = Tabla4.Rows(0).Item("TotalReactiva").ToString
                            Else
                                rowrecibo1.Item("reactiva") = DBNull.Value
                            End If

                            ' Data is for the previous calendar year, while the file name carries
                            ' the current year.
                            rowrecibo1.Item("año") = Now.Year - 1

                            Tabla1.Rows.Add(rowrecibo1)
                        End If
                    End If

                End If


            Next

            ' Output goes to the application folder and is overwritten on each run, because append
            ' is False. The name joins a fixed prefix, the form number, the distributor code and
            ' the current year.
            Using sw1 As New StreamWriter(AppPath(True) & "\CIR4_2014_1_" & CodigoDistribuidora & "_" & Now.Year & ".txt", False)

            ' Each row becomes one line of fields, each ended by ';', including the last one
            ' before the line break. Empty values are written as NULL. Numbers get three decimals
            ' with any comma replaced by a dot, so 4,6 under a comma culture becomes 4.600.
            For Each row1 As DataRow In Tabla1.Rows
                sw1.Write(IIf(row1.Item("nudo").ToString <> "", row1.Item("nudo").ToString, "NULL") & ";")
                If row1.Item("x").ToString <> "" Then
                    sw1.Write(IIf(row1.Item("x").ToString <> "", Format(row1.Item("x"), "0.000").Replace(",", "."), "NULL") & ";")
                Else
                    sw1.Write("NULL;")
                End If
                If row1.Item("y").ToString <> "" Then
                    sw1.Write(IIf(row1.Item("y").ToString <> "", Format(row1.Item("y"), "0.000").Replace(",", "."), "NULL") & ";")
                Else
                    sw1.Write("NULL;")
                End If
                ' Fixed NULL field between the coordinates and cnae, backed by no column.
                sw1.Write("NULL;")
                sw1.Write(IIf(row1.Item("cnae").ToString <> "", row1.Item("cnae").ToString, "NULL") & ";")
                sw1.Write(IIf(row1.Item("equipo").ToString <> "", row1.Item("equipo").ToString, "NULL") & ";")
                sw1.Write(IIf(row1.Item("tarifa").ToString <> "", row1.Item("tarifa").ToString, "NULL") & ";")
                sw1.Write(IIf(row1.Item("calidad").ToString <> "", row1.Item("calidad").ToString, "NULL") & ";")
                sw1.Write(IIf(row1.Item("CUPS").ToString <> "", row1.Item("CUPS").ToString, "NULL") & ";")
                sw1.Write(IIf(row1.Item("COD_DIS").ToString <> "", row1.Item("COD_DIS").ToString, "NULL") & ";")
                sw1.Write(IIf(row1.Item("municipio").ToString <> "", row1.Item("municipio").ToString, "NULL") & ";")
                sw1.Write(IIf(row1.Item("provincia").ToString <> "", row1.Item("provincia").ToString, "NULL") & ";")
                sw1.Write(IIf(row1.Item("conexion").ToString <> "", row1.Item("conexion").ToString, "NULL") & ";")
                Dim tensionNum As Double
                ' tension is written only when it parses as a number; otherwise the field is NULL.
                If Double.TryParse(row1.Item("tension").ToString, tensionNum) Then
                    sw1.Write(IIf(row1.Item("tension").ToString <> "", Format(Double.Parse(row1.Item("tension")), "0.000").Replace(",", "."), "NULL") & ";")
                Else
                    sw1.Write("NULL;")
                End If
                sw1.Write(IIf(row1.Item("estado").ToString <> "", row1.Item("estado").ToString, "NULL") & ";")
                If row1.Item("potcontratada").ToString <> "" Then
                    sw1.Write(IIf(row1.Item("potcontratada").ToString <> "", Format(Double.Parse(row1.Item("potcontratada")), "0.000").Replace(",", "."), "NULL") & ";")
                Else
                    sw1.Write("NULL;")
                End If
                If row1.Item("potfacturada").ToString <> "" Then
                    sw1.Write(IIf(row1.Item("potfacturada").ToString <> "", Format(Double.Parse(row1.Item("potfacturada")), "0.000").Replace(",", "."), "NULL") & ";")
                Else
                    sw1.Write("NULL;")
                End If
                If row1.Item("potadscrita").ToString <> "" Then
                    sw1.Write(IIf(row1.Item("potadscrita").ToString <> "", Format(Double.Parse(row1.Item("potadscrita")), "0.000").Replace(",", "."), "NULL") & ";")
                Else
                    sw1.Write("NULL;")
                End If
                If row1.Item("activa").ToString <> "" Then
                    sw1.Write(IIf(row1.Item("activa").ToString <> "", Format(Double.Parse(row1.Item("activa")), "0.000").Replace(",", "."), "NULL") & ";")
                Else
                    sw1.Write("NULL;")
                End If
                If row1.Item("reactiva").ToString <> "" Then
                    sw1.Write(IIf(row1.Item("reactiva").ToString <> "", Format(Double.Parse(row1.Item("reactiva")), "0.000").Replace(",", "."), "NULL") & ";")
                Else
                    sw1.Write("NULL;")
                End If
                sw1.Write(IIf(row1.Item("año").ToString <> "", row1.Item("año").ToString, "NULL") & ";" & vbNewLine)
            Next

            ' Close flushes the lines to disk, and the Using block also disposes the writer if an
            ' exception leaves it.
            sw1.Close()
            End Using

            MessageBox.Show("Formulario 1 - Fichero creado correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            ' Any failure ends the whole form with the exception's message. A failure before the
            ' writer opens leaves any earlier file untouched.
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub Formulario1bis()
        Try
            Dim CodigoDistribuidora As String = CodigoEmpR1(CodigoEmpresa)

            ' Subscribers active in the previous year under the same date rules as form 1. The
            ' expression empresa - empresa + 1 always equals 1, so the meter join keeps only
            ' tipoaparato 1 and claseaparato 1. Grouping includes serial number and installation,
            ' so several matching meters give several rows. lecturas counts previous-year
            ' readings, and COUNT over the left-joined column counts only matches, giving 0 with
            ' none. instalacion is the meter's instal when ISDATE accepts it, else the
            ' registration date.
            Dim sSql As String = "SELECT abonados.CUPS, abonados.codabonado, alq.PrecioActual as alquiler, Count(lec.empresa) as lecturas, Abonados.PCKW_AB as potencia, " &
                    "con.numeroserie, tar.Descripcion as tarifa, (case isdate(con.instal) when 0 then Abonados.FechaAlta else con.instal end) as instalacion " &
                    " FROM abonados " &
                    " left join contadores con on Abonados.empresa = con.empresa and con.abonado = Abonados.CodAbonado " &
                    " and abonados.empresa - abonados.empresa +1 = con.tipoaparato and abonados.empresa - abonados.empresa +1 = con.claseaparato " &
                    " left join [TIPOS Alquiler] alq on Abonados.empresa = alq.Empresa and Abonados.TAlqReac = alq.CodAlquiler " &
                    " left join EstructuraTarifasPeajes tar on Abonados.empresa = tar.Empresa and Abonados.TarifaPeaje = tar.Tarifa  " &
                    " left join (Select * from lecturas where EMPRESA = @empresa and añolectura = " & Now.Year - 1 & ") lec on lec.empresa = abonados.empresa and lec.codabonado = abonados.codabonado " &
                    " WHERE Abonados.Empresa= @empresa and (abonados.fechabaja >= '01/01/" & Now.Year - 1 & "' or abonados.fechabaja is null) " &
                    " and (fechaalta <= '31/12/" & Now.Year - 1 & "' or fechaalta is null) " &
                    " group by abonados.codabonado, abonados.cups, alq.PrecioActual, Abonados.PCKW_AB, con.numeroserie, tar.Descripcion, con.instal, abonados.fechaalta "

            Dim comando As New SqlClient.SqlCommand(sSql, db)
            comando.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim adaptador As New SqlClient.SqlDataAdapter(comando)
            Dim Tabla As New DataTable
            adaptador.Fill(Tabla)

            If Tabla.Rows.Count() = 0 Then
                MsgBox("Formulario 1bis - No hay datos para procesar Fichero.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            Dim sSql1 As String = "Drop table " & nombretabla1bis & ""
            Dim comando1 As New SqlClient.SqlCommand(sSql1, db)
            Try
                comando1.ExecuteNonQuery()
            Catch ex As Exception

            End Try
            ' CINI holds 7 characters, the length getCINI builds.
            comando1.CommandText = "CREATE TABLE " & nombretabla1bis & " (CUPS nvarchar(22),CINI nvarchar(7), instalacion nvarchar(10), lecturas float, cambio nvarchar(1), baja nvarchar(1), año int)"
            comando1.ExecuteNonQuery()

            Dim comando2 As New SqlClient.SqlCommand("Select * from " & nombretabla1bis & "", db)
            Dim adaptador1 As New SqlClient.SqlDataAdapter(comando2)
            Dim Tabla1 As New DataTable
            adaptador1.Fill(Tabla1)

            Dim MiCB1 As New SqlClient.SqlCommandBuilder(adaptador1)

            For Each row As DataRow In Tabla.Rows
                Dim rowrecibo1 As DataRow = Tabla1.NewRow()

                rowrecibo1.Item("CUPS") = row.Item("CUPS")

                ' The code depends on rental price, contracted power, tariff description and meter
                ' serial number; see getCINI.
                rowrecibo1.Item("CINI") = getCINI(row.Item("alquiler").ToString, row.Item("potencia").ToString, row.Item("tarifa").ToString, row.Item("numeroserie").ToString)

                ' A date that parses under the current culture becomes month and four-digit year
                ' separated by a slash. Unparseable or empty text leaves it empty, which is
                ' written as NULL.
                Dim inst As Date
                Dim instal As String = ""
                If row.Item("instalacion").ToString <> "" Then
                    If Date.TryParse(row.Item("instalacion").ToString, inst) Then
                        instal = inst.ToString("MM/yyyy")
                    End If
                End If
                rowrecibo1.Item("instalacion") = instal

                rowrecibo1.Item("lecturas") = row.Item("lecturas")

                ' baja is "1" when the subscriber has at least one OrdenesClientes order of tipo
                ' 10 closed in the previous year, else "0".
                Dim sSql4 As String = "select * from OrdenesClientes where Empresa = @empresa and tipo = 10 and year(FechaCierre) = " & Now.Year - 1 & " and Abonado = @abonado"
                Dim comando5 As New SqlClient.SqlCommand(sSql4, db)
                comando5.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                comando5.Parameters.Add("@abonado", SqlDbType.Int).Value = row.Item("codabonado")
                Dim adaptador4 As New SqlClient.SqlDataAdapter(comando5)
                Dim Tabla4 As New DataTable
                adaptador4.Fill(Tabla4)
                If Tabla4.Rows.Count > 0 Then
                    rowrecibo1.Item("baja") = "1"
                Else
                    rowrecibo1.Item("baja") = "0"
                End If

                ' cambio is "1" when more than one distinct NombreAbonado appears on that CUPS's
                ' previous-year ReciboGrafico rows. One name, or none, gives "0".
                Dim sSql5 As String = "select distinct NombreAbonado from ReciboGrafico where Empresa = @empresa and AñoLectura = " & Now.Year - 1 & " and cups =@CUPS"
                Dim comando6 As New SqlClient.SqlCommand(sSql5, db)
                comando6.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                comando6.Parameters.Add("@CUPS", SqlDbType.NVarChar).Value = row.Item("CUPS").ToString
                Dim adaptador5 As New SqlClient.SqlDataAdapter(comando6)
                Dim Tabla5 As New DataTable
                adaptador5.Fill(Tabla5)
                If Tabla5.Rows.Count > 1 Then
                    rowrecibo1.Item("cambio") = "1"
                Else
                    rowrecibo1.Item("cambio") = "0"
                End If

                rowrecibo1.Item("año") = Now.Year - 1

                Tabla1.Rows.Add(rowrecibo1)
            Next

            ' Same naming and overwrite rules as form 1's file.
            Dim sw1 As New StreamWriter(AppPath(True) & "\CIR4_2014_1bis_" & CodigoDistribuidora & "_" & Now.Year & ".txt", False)

            For Each row1 As DataRow In Tabla1.Rows
                sw1.Write(IIf(row1.Item("CUPS").ToString <> "", row1.Item("CUPS").ToString, "NULL") & ";")
                sw1.Write(IIf(row1.Item("CINI").ToString <> "", row1.Item("CINI").ToString, "NULL") & ";")
                sw1.Write(IIf(row1.Item("instalacion").ToString <> "", row1.Item("instalacion").ToString, "NULL") & ";")
                If row1.Item("lecturas").ToString <> "" Then
                    ' lecturas is a count but is still written with three decimals, so 12 becomes
                    ' 12.000.
                    sw1.Write(IIf(row1.Item("lecturas").ToString <> "", Format(Double.Parse(row1.Item("lecturas")), "0.000").Replace(",", "."), "NULL") & ";")
                Else
                    sw1.Write("NULL;")
                End If
                sw1.Write(IIf(row1.Item("cambio").ToString <> "", row1.Item("cambio").ToString, "NULL") & ";")
                sw1.Write(IIf(row1.Item("baja").ToString <> "", row1.Item("baja").ToString, "NULL") & ";")
                sw1.Write(IIf(row1.Item("año").ToString <> "", row1.Item("año").ToString, "NULL") & ";" & vbNewLine)
            Next

            sw1.Close()

            MessageBox.Show("Formulario 1bis - Fichero creado correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub Formulario11()
        Try


            Dim CodigoDistribuidora As String = CodigoEmpR1(CodigoEmpresa)

            ' Every center of the company, with no date filter. The INE codes come through the
            ' joined city and province tables.
            Dim sSql As String = "SELECT Centros.*, Ciudades.CodigoINE as CiudadINE, Tablaprovincias.CodigoINE AS ProvinciaINE " &
                        " FROM Centros " &
                        " LEFT JOIN Tablaprovincias ON Centros.ProvinciaINE = Tablaprovincias.[prov-cod] AND Centros.Empresa = Tablaprovincias.[prov-emp] " &
                        " LEFT JOIN Ciudades ON Centros.Empresa = Ciudades.empresa AND Centros.MunicipioINE = Ciudades.codigo " &
                        " where Centros.Empresa=@empresa"

            Dim comando As New SqlClient.SqlCommand(sSql, db)
            comando.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim adaptador As New SqlClient.SqlDataAdapter(comando)
            Dim Tabla As New DataTable
            adaptador.Fill(Tabla)

            If Tabla.Rows.Count() = 0 Then
                MsgBox("Formulario 11 - No hay datos para procesar Fichero.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            Dim sSql1 As String = "Drop table " & nombretabla11 & ""
            Dim comando1 As New SqlClient.SqlCommand(sSql1, db)
            Try
                comando1.ExecuteNonQuery()
            Catch ex As Exception

            End Try
            comando1.CommandText = "CREATE TABLE " & nombretabla11 & " (nudo nvarchar(20), ct nvarchar(20), cini nvarchar(7),x float, y float, " &
                "municipio nvarchar(5), " &
                " provincia nvarchar(2), tension nvarchar(12), tipo nvarchar(1), potencia float, energia float, picoActiva float, picoReactiva float, " &
                "salidasUtilizadas int, salidasMaximas int, " &
                " COD_DIS nvarchar(6), porcentaje float, perteneceCompañia nvarchar(1), año int, maquinas int)"
            comando1.ExecuteNonQuery()

            Dim comando2 As New SqlClient.SqlCommand("Select * from " & nombretabla11 & "", db)
            Dim adaptador1 As New SqlClient.SqlDataAdapter(comando2)
            Dim Tabla1 As New DataTable
            adaptador1.Fill(Tabla1)

            Dim MiCB1 As New SqlClient.SqlCommandBuilder(adaptador1)

            For Each row As DataRow In Tabla.Rows
                Dim rowrecibo1 As DataRow = Tabla1.NewRow()

                ' Fields are copied straight from Centros. Columns not assigned here (energia, the
                ' two peaks, salidasUtilizadas, perteneceCompañia and maquinas) stay DBNull and
                ' come out as NULL.
                rowrecibo1.Item("nudo") = row.Item("Nudo")
                rowrecibo1.Item("ct") = row.Item("CodCentro")
                rowrecibo1.Item("cini") = row.Item("CodigoCINI")
                rowrecibo1.Item("x") = row.Item("Longitud")
                rowrecibo1.Item("y") = row.Item("Latitud")
                If (row.Item("CiudadINE").ToString.Length = 5) Then
                    rowrecibo1.Item("municipio") = getMunicipioINE(row.Item("CiudadINE").ToString)
                ElseIf row.Item("CiudadINE").ToString.Length = 6 Then
                    rowrecibo1.Item("municipio") = getMunicipioINE(row.Item("CiudadINE").ToString.Substring(0, 5))
                End If


                If (row.Item("ProvinciaINE").ToString.Length = 5) Then
                    rowrecibo1.Item("provincia") = row.Item("ProvinciaINE").ToString.Substring(0, 2)
                End If

                ' An empty high-side tension stays DBNull. Any other value is stored as text and
                ' must parse as a number when written, or the catch below ends the form.
                rowrecibo1.Item("tension") = IIf(row.Item("TensionLadoAlta").ToString <> "", row.Item("TensionLadoAlta"), DBNull.Value)
                rowrecibo1.Item("tipo") = row.Item("TipoInstalacion").ToString
                rowrecibo1.Item("potencia") = row.Item("PotenciaInstalada")
                rowrecibo1.Item("salidasMaximas") = row.Item("NumeroSalidas")
                rowrecibo1.Item("COD_DIS") = CodigoDistribuidora
                rowrecibo1.Item("porcentaje") = row.Item("Propiedad")
                rowrecibo1.Item("año") = Now.Year - 1

                Tabla1.Rows.Add(rowrecibo1)
            Next

            Using sw1 As New StreamWriter(AppPath(True) & "\CIR4_2014_11_" & CodigoDistribuidora & "_" & Now.Year & ".txt", False)

            For Each row1 As DataRow In Tabla1.Rows
                sw1.Write(IIf(row1.Item("nudo").ToString <> "", row1.Item("nudo").ToString, "NULL") & ";")
                sw1.Write(IIf(row1.Item("ct").ToString <> "", row1.Item("ct").ToString, "NULL") & ";")
                sw1.Write(IIf(row1.Item("cini").ToString <> "", row1.Item("cini").ToString, "NULL") & ";")
                If row1.Item("x").ToString <> "" Then
                    sw1.Write(IIf(row1.Item("x").ToString <> "", Format(Double.Parse(row1.Item("x")), "0.000").Replace(",", "."), "NULL") & ";")
                Else
                    sw1.Write("NULL;")
                End If
                If row1.Item("y").ToString <> "" Then
                    sw1.Write(IIf(row1.Item("y").ToString <> "", Format(Double.Parse(row1.Item("y")), "0.000").Replace(",", "."), "NULL") & ";")
                Else
                    sw1.Write("NULL;")
                End If
                ' Fixed NULL field after the coordinates, backed by no column.
                sw1.Write("NULL;")
                sw1.Write(IIf(row1.Item("municipio").ToString <> "", row1.Item("municipio").ToString, "NULL") & ";")
                sw1.Write(IIf(row1.Item("provincia").ToString <> "", row1.Item("provincia").ToString, "NULL") & ";")
                If row1.Item("tension").ToString <> "" Then
                    sw1.Write(IIf(row1.Item("tension").ToString <> "", Format(Double.Parse(row1.Item("tension")), "0.000").Replace(",", "."), "NULL") & ";")
                Else
                    sw1.Write("NULL;")
                End If
                sw1.Write(IIf(row1.Item("tipo").ToString <> "", row1.Item("tipo").ToString, "NULL") & ";")
                If row1.Item("potencia").ToString <> "" Then
                    sw1.Write(IIf(row1.Item("potencia").ToString <> "", Format(Double.Parse(row1.Item("potencia")), "0.000").Replace(",", "."), "NULL") & ";")
                Else
                    sw1.Write("NULL;")
                End If
                If row1.Item("energia").ToString <> "" Then
                    sw1.Write(IIf(row1.Item("energia").ToString <> "", Format(Double.Parse(row1.Item("energia")), "0.000").Replace(",", "."), "NULL") & ";")
                Else
                    sw1.Write("NULL;")
                End If
                If row1.Item("picoActiva").ToString <> "" Then
                    sw1.Write(IIf(row1.Item("picoActiva").ToString <> "", Format(Double.Parse(row1.Item("picoActiva")), "0.000").Replace(",", "."), "NULL") & ";")
                Else
                    sw1.Write("NULL;")
                End If
                If row1.Item("picoReactiva").ToString <> "" Then
                    sw1.Write(IIf(row1.Item("picoReactiva").ToString <> "", Format(Double.Parse(row1.Item("picoReactiva")), "0.000").Replace(",", "."), "NULL") & ";")
                Else
                    sw1.Write("NULL;")
                End If
                sw1.Write(IIf(row1.Item("salidasUtilizadas").ToString <> "", row1.Item("salidasUtilizadas").ToString, "NULL") & ";")
                sw1.Write(IIf(row1.Item("salidasMaximas").ToString <> "", row1.Item("salidasMaximas").ToString, "NULL") & ";")
                sw1.Write(IIf(row1.Item("COD_DIS").ToString <> "", row1.Item("COD_DIS").ToString, "NULL") & ";")
                If row1.Item("porcentaje").ToString <> "" Then
                    ' The ownership percentage uses two decimals, so 100 becomes 100.00.
                    sw1.Write(IIf(row1.Item("porcentaje").ToString <> "", Format(Double.Parse(row1.Item("porcentaje")), "0.00").Replace(",", "."), "NULL") & ";")
                Else
                    sw1.Write("NULL;")
                End If
                sw1.Write(IIf(row1.Item("perteneceCompañia").ToString <> "", row1.Item("perteneceCompañia").ToString, "NULL") & ";")
                sw1.Write(IIf(row1.Item("año").ToString <> "", row1.Item("año").ToString, "NULL") & ";")
                sw1.Write(IIf(row1.Item("maquinas").ToString <> "", row1.Item("maquinas").ToString, "NULL") & ";" & vbNewLine)
            Next

            sw1.Close()
            End Using

            MessageBox.Show("Formulario 11 - Fichero creado correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub Formulario26D()
        Try


            Dim CodigoDistribuidora As String = CodigoEmpR1(CodigoEmpresa)

            ' Distinct municipality/province INE pairs that had municipal tax invoices in the
            ' previous year. Pairs whose city or province finds no match come back with NULL
            ' codes.
            Dim sSql As String = "select distinct c.CodigoINE as municipio, p.CodigoINE as provincia from ImpuestoMunicipalFacturas i " &
                    " left join Ciudades c on i.Empresa = c.Empresa and i.Poblacion = c.codigo " &
                    " left join Tablaprovincias p on c.empresa = p.[prov-emp] and p.[prov-cod] = c.Provincia " &
                    " where i.Empresa = @empresa and Año = " & Now.Year - 1 & " "

            Dim comando As New SqlClient.SqlCommand(sSql, db)
            comando.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim adaptador As New SqlClient.SqlDataAdapter(comando)
            Dim Tabla As New DataTable
            adaptador.Fill(Tabla)

            If Tabla.Rows.Count() = 0 Then
                MsgBox("Formulario 26D - No hay datos para procesar Fichero.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            Dim sSql1 As String = "Drop table " & nombretabla26D & ""
            Dim comando1 As New SqlClient.SqlCommand(sSql1, db)
            Try
                comando1.ExecuteNonQuery()
            Catch ex As Exception

            End Try
            comando1.CommandText = "CREATE TABLE " & nombretabla26D & " (COD_DIS nvarchar(6),provincia nvarchar(2), municipio nvarchar(4), tasa float, año int)"
            comando1.ExecuteNonQuery()

            Dim comando2 As New SqlClient.SqlCommand("Select * from " & nombretabla26D & "", db)
            Dim adaptador1 As New SqlClient.SqlDataAdapter(comando2)
            Dim Tabla1 As New DataTable
            adaptador1.Fill(Tabla1)

            Dim MiCB1 As New SqlClient.SqlCommandBuilder(adaptador1)

            ' With rbDiferenciado checked, the file gets one row per pair, with that pair's tax
            ' summed and rounded to two decimals. Otherwise it gets a single row holding the
            ' company's total, with empty province and municipality written as NULL.
            If rbDiferenciado.Checked Then
                For Each row As DataRow In Tabla.Rows
                    Dim sSql4 As String = "select round(sum(i.Impuesto),2) as impuesto from ImpuestoMunicipalFacturas i " &
                        " left join Ciudades c on i.Empresa = c.Empresa and i.Poblacion = c.codigo " &
                        " left join Tablaprovincias p on c.empresa = p.[prov-emp] and p.[prov-cod] = c.Provincia " &
                        " where i.Empresa = @empresa and Año = " & Now.Year - 1 & " and c.CodigoINE = @municipio and p.CodigoINE = @provincia "
                    Dim comando5 As New SqlClient.SqlCommand(sSql4, db)
                    comando5.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                    comando5.Parameters.Add("@municipio", SqlDbType.NVarChar).Value = row.Item("municipio")
                    comando5.Parameters.Add("@provincia", SqlDbType.NVarChar).Value = row.Item("provincia")
                    Dim adaptador4 As New SqlClient.SqlDataAdapter(comando5)
                    Dim Tabla4 As New DataTable
                    adaptador4.Fill(Tabla4)
                    ' SUM without GROUP BY returns one row, so this test passes for every pair. A
                    ' pair with NULL codes matches nothing through the = comparisons, so its sum
                    ' is NULL and tasa is written as NULL.
                    If Tabla4.Rows.Count > 0 Then
                        Dim rowrecibo1 As DataRow = Tabla1.NewRow()
                        rowrecibo1.Item("COD_DIS") = CodigoDistribuidora
                        If (row.Item("municipio").ToString.Length = 5) Then
                            rowrecibo1.Item("municipio") = getMunicipioINE(row.Item("municipio").ToString)
                        ElseIf row.Item("municipio").ToString.Length = 6 Then
                            rowrecibo1.Item("municipio") = getMunicipioINE(row.Item("municipio").ToString.Substring(0, 5))
                        End If


                        If (row.Item("provincia").ToString.Length = 5) Then
                            rowrecibo1.Item("provincia") = row.Item("provincia").ToString.Substring(0, 2)
                        End If

                        rowrecibo1.Item("tasa") = Tabla4.Rows(0).Item("impuesto")
                        rowrecibo1.Item("año") = Now.Year - 1

                        Tabla1.Rows.Add(rowrecibo1)
                    End If
                Next
            Else
                ' Same filter as the list query but without the pair condition. Invoices whose
                ' city or province has no INE match are therefore included in this total, unlike
                ' in the per-pair branch.
                Dim sSql4 As String = "select round(sum(i.Impuesto),2) as impuesto from ImpuestoMunicipalFacturas i " &
                        " left join Ciudades c on i.Empresa = c.Empresa and i.Poblacion = c.codigo " &
                        " left join Tablaprovincias p on c.empresa = p.[prov-emp] and p.[prov-cod] = c.Provincia " &
                        " where i.Empresa = @empresa and Año = " & Now.Year - 1 & ""
                Dim comando5 As New SqlClient.SqlCommand(sSql4, db)
                comando5.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                Dim adaptador4 As New SqlClient.SqlDataAdapter(comando5)
                Dim Tabla4 As New DataTable
                adaptador4.Fill(Tabla4)
                If Tabla4.Rows.Count > 0 Then
                    Dim rowrecibo1 As DataRow = Tabla1.NewRow()
                    rowrecibo1.Item("COD_DIS") = CodigoDistribuidora
                    rowrecibo1.Item("municipio") = ""
                    rowrecibo1.Item("provincia") = ""

                    rowrecibo1.Item("tasa") = Tabla4.Rows(0).Item("impuesto")
                    rowrecibo1.Item("año") = Now.Year - 1

                    Tabla1.Rows.Add(rowrecibo1)
                End If
            End If

            ' Same naming and overwrite rules as the other files.
            Dim sw1 As New StreamWriter(AppPath(True) & "\CIR4_2014_26D_" & CodigoDistribuidora & "_" & Now.Year & ".txt", False)

            For Each row1 As DataRow In Tabla1.Rows
                sw1.Write(IIf(row1.Item("COD_DIS").ToString <> "", row1.Item("COD_DIS").ToString, "NULL") & ";")
                sw1.Write(IIf(row1.Item("provincia").ToString <> "", row1.Item("provincia").ToString, "NULL") & ";")
                sw1.Write(IIf(row1.Item("municipio").ToString <> "", row1.Item("municipio").ToString, "NULL") & ";")
                ' The tax uses two decimals with a dot, so 1234,5 becomes 1234.50.
                If row1.Item("tasa").ToString <> "" Then
                    sw1.Write(IIf(row1.Item("tasa").ToString <> "", Format(Double.Parse(row1.Item("tasa")), "0.00").Replace(",", "."), "NULL") & ";")
                Else
                    sw1.Write("NULL;")
                End If
                sw1.Write(IIf(row1.Item("año").ToString <> "", row1.Item("año").ToString, "NULL") & ";" & vbNewLine)
            Next

            sw1.Close()

            MessageBox.Show("Formulario 26D - Fichero creado correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the company's oficio as the distributor code, keyed on the global CodigoEmpresa. The
    ''' result is "R1-" when no company row exists or oficio is NULL. If the query fails, the error
    ''' is shown and Resume Next carries on to the default, so "R1-" is returned.
    ''' </summary>
    Private Function CodigoEmpR1(Empresa As Object) As String
        On Error GoTo L0

        Dim s As String = "select oficio from empresa where CodigoEmpresa = @empresa"
        Dim comando As New SqlClient.SqlCommand(s, db)
        comando.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
        Dim adaptador As New SqlClient.SqlDataAdapter(comando)
        Dim Tabla As New DataTable
        adaptador.Fill(Tabla)
        CodigoEmpR1 = ("R1-")
        If Not Tabla.Rows.Count() = 0 Then
            If Not IsDBNull(Tabla.Rows(0).Item("oficio")) Then
                CodigoEmpR1 = Tabla.Rows(0).Item("oficio")
            End If
        End If


        Exit Function
L0:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Returns "SMT" unless the subscriber's first meter of tipoaparato 1 and claseaparato 1 has AD
    ''' = "A", which gives "MEC". No meter, or a NULL AD, keeps "SMT". A failed query shows its
    ''' error and also ends with "SMT" through Resume Next.
    ''' </summary>
    Private Function Equipo(Cliente As Object) As String
        On Error GoTo L0
        Dim s As String = "select * from contadores where Empresa = @empresa and tipoaparato=1 and claseaparato=1 and abonado=@abonado"
        Dim comando As New SqlClient.SqlCommand(s, db)
        comando.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
        comando.Parameters.Add("@abonado", SqlDbType.Int).Value = Cliente
        Dim adaptador As New SqlClient.SqlDataAdapter(comando)
        Dim Tabla As New DataTable
        adaptador.Fill(Tabla)
        Equipo = "SMT"
        If Not Tabla.Rows.Count() = 0 Then
            If Not IsDBNull(Tabla.Rows(0).Item("AD")) Then
                If Tabla.Rows(0).Item("AD") = "A" Then
                    Equipo = "MEC"
                End If
            End If
        End If
        Exit Function
L0:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Turns a 5-character INE code into its 3 municipality digits followed by the DC stored in
    ''' MunicipiosINE. For example, "12345" splits into province "12" and municipality "345", and a
    ''' stored DC of 6 gives "3456". Empty input returns "". Any other length sends empty province
    ''' and municipality to the query. No matching row returns "".
    ''' </summary>
    Private Function getMunicipioINE(municipio As String) As String
        On Error GoTo L0

        If municipio = "" Then
            getMunicipioINE = ""
            Exit Function
        End If

        Dim prov As String = ""
        Dim muni As String = ""
        If municipio.Length = 5 Then
            prov = municipio.Substring(0, 2)
            muni = municipio.Substring(2, 3)
        End If
        Dim sSql As String = "select DC from MunicipiosINE where Provincia=@provincia and Municipio = @municipio"

        Dim comando As New SqlClient.SqlCommand(sSql, db)
        comando.Parameters.Add("@provincia", SqlDbType.NVarChar).Value = prov
        comando.Parameters.Add("@municipio", SqlDbType.NVarChar).Value = muni
        Dim adaptador As New SqlClient.SqlDataAdapter(comando)
        Dim Tabla As New DataTable
        adaptador.Fill(Tabla)

        If Not Tabla.Rows.Count() = 0 Then
            Return muni & Tabla.Rows(0).Item("DC").ToString
        Else
            Return ""
        End If

' Reached only through an error, because both branches above return. Resume Next then continues
' after the failed statement.
L0:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Builds "I310" followed by three characters: a rental digit, a power or meter digit, and a
    ''' letter. For example, alquiler "1.5", potencia "20", tarifa "3.0A" and serial "ABC" give "1"
    ''' and "3". The tariff reduces to "30", not "62", and 20 reaches 15, giving "O". The result is
    ''' "I31013O".
    ''' </summary>
    Private Function getCINI(alquiler As String, potencia As String, tarifa As String, hostname As String) As String
        On Error GoTo L0

        Dim num As String = ""
        Dim num2 As String = ""
        Dim letra As String = ""

        ' Any rental value other than empty or "0" counts as rented.
        If alquiler <> "" And alquiler <> "0" Then
            num = "1"
        Else
            num = "2"
        End If

        Dim potenciaNum As Double
        If potencia <> "" Then
            ' Double.Parse uses the current culture. A failure shows its error, and Resume Next
            ' continues with potenciaNum still 0.
            potenciaNum = Double.Parse(potencia)
        Else
            potenciaNum = 0
        End If

        ' At 450 or more the digit is "2" whatever the meter. Below that, a meter without a serial
        ' number gives "1" and one with a serial number gives "3".
        If potenciaNum >= 450 Then
            num2 = "2"
        Else
            If hostname = "" Then
                num2 = "1"
            Else
                num2 = "3"
            End If
        End If

        ' Upper-casing and then dropping dots and every letter A maps, for example, "6.2a" or
        ' "6.2A" to "62", which gives K at any power. Otherwise power bands apply: 450 and above
        ' L, 50 and above M, 15 and above O, below that P.
        If tarifa.ToUpper.Replace(".", "").Replace("A", "") = "62" Then
            letra = "K"
        Else
            If potenciaNum >= 450 Then
                letra = "L"
            Else
                If potenciaNum >= 50 Then
                    letra = "M"
                Else
                    If potenciaNum >= 15 Then
                        letra = "O"
                    Else
                        letra = "P"
                    End If
                End If
            End If
        End If

        Return "I310" & num & num2 & letra

L0:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Stores the chosen zone, hides the panel and starts form 1 together with any other checked
    ''' forms. This is the only place bgf1 is started.
    ''' </summary>
    Private Sub btnContinuarZonaCalidad_Click(sender As Object, e As EventArgs) Handles btnContinuarZonaCalidad.Click
        pnlZonaCalidad.Visible = False

        If rbU.Checked Then
            zonaCalidad = "U"
        End If
        If rbSU.Checked Then
            zonaCalidad = "SU"
        End If
        If rbRC.Checked Then
            zonaCalidad = "RC"
        End If
        If rbRD.Checked Then
            zonaCalidad = "RD"
        End If

        cargando1.Visible = True
        bgf1 = New System.ComponentModel.BackgroundWorker
        bgf1.RunWorkerAsync()

        If chkF1bis.Checked Then
            cargando1bis.Visible = True
            bgf1bis = New System.ComponentModel.BackgroundWorker
            bgf1bis.RunWorkerAsync()
        End If

        If chkF11.Checked Then
            cargando11.Visible = True
            bgf11 = New System.ComponentModel.BackgroundWorker
            bgf11.RunWorkerAsync()
        End If

        If chkF26D.Checked Then
            cargando26D.Visible = True
            bgf26D = New System.ComponentModel.BackgroundWorker
            bgf26D.RunWorkerAsync()
        End If
    End Sub

    Private Sub btnAyuda1_Click(sender As Object, e As EventArgs) Handles btnAyuda1.Click

    End Sub

    Private Sub btnAyuda1bis_Click(sender As Object, e As EventArgs) Handles btnAyuda1bis.Click

    End Sub

    Private Sub btnAyuda11_Click(sender As Object, e As EventArgs) Handles btnAyuda11.Click

    End Sub

    Private Sub btnAyuda26D_Click(sender As Object, e As EventArgs) Handles btnAyuda26D.Click

    End Sub

    ''' <summary>
    ''' DoWork runs on a pool thread. Each FormularioX catches its own exceptions, so the completed
    ''' handlers receive no error.
    ''' </summary>
    Private Sub bgf1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgf1.DoWork
        Formulario1()
    End Sub

    Private Sub bgf1bis_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgf1bis.DoWork
        Formulario1bis()
    End Sub
    Private Sub bgf11_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgf11.DoWork
        Formulario11()
    End Sub

    Private Sub bgf26D_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgf26D.DoWork
        Formulario26D()
    End Sub

    ''' <summary>
    ''' Runs when the worker ends, whether its form wrote a file, found no data or failed.
    ''' </summary>
    Private Sub bgf1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgf1.RunWorkerCompleted
        cargando1.Visible = False
    End Sub

    Private Sub bgf1bis_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgf1bis.RunWorkerCompleted
        cargando1bis.Visible = False
    End Sub

    Private Sub bgf11_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgf11.RunWorkerCompleted
        cargando11.Visible = False
    End Sub

    Private Sub bgf26D_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgf26D.RunWorkerCompleted
        cargando26D.Visible = False
    End Sub

    ''' <summary>
    ''' Returns True when MunicipiosINE can be read and has at least one row. An empty table and a
    ''' failed query both return False, each with its own message when mensajes is True.
    ''' </summary>
    Private Function comprobarTablaMunicipios(mensajes As Boolean) As Boolean
        Dim sSql As String = "select top 1 Provincia from MunicipiosINE"
        Dim comando As New SqlClient.SqlCommand(sSql, db)
        Dim adaptador As New SqlClient.SqlDataAdapter(comando)
        Dim Tabla As New DataTable
        Try
            adaptador.Fill(Tabla)
            If Tabla.Rows.Count = 0 Then
                If mensajes Then
                    MessageBox.Show("La tabla de municipios INE está vacia", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If
                Return False
            End If
            Return True
        Catch ex As Exception
            If mensajes Then
                MessageBox.Show("No existe la tabla de municipios INE", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reloads MunicipiosINE from MunicipiosINE.xls in the application folder. It ensures the table
    ''' exists, reads sheet dic11, keeps the rows that qualify, empties the table and then inserts
    ''' the kept rows.
    ''' </summary>
    Private Sub btnImportarMunicipios_Click(sender As Object, e As EventArgs) Handles btnImportarMunicipios.Click
        Try
            If Not File.Exists(AppPath(True) & "MunicipiosINE.xls") Then
                MessageBox.Show("No se ha encontrado el archivo con los códigos de Municipios en la carpeta de la aplicación", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            ' The wait cursor is reset only on the success path below.
            Cursor = Cursors.WaitCursor

            ' The create fails when the table already exists and the delete below fails when it
            ' is missing. Each error is ignored, so either way an empty table is left to fill.
            Try
                Dim sSql As String = "CREATE TABLE [dbo].[MunicipiosINE]([Provincia] [nvarchar](2) NULL,[Municipio] [nvarchar](3) NULL,[DC] [int] NULL,[Nombre] [nvarchar](80) NULL) ON [PRIMARY]"
                Dim comando As New SqlClient.SqlCommand(sSql, db)
                comando.ExecuteNonQuery()
            Catch ex As Exception
                ':::that´s life
            End Try

            'sacamos las columnas de la tabla original
            Dim sSqlTablaOriginal As String = "select * from MunicipiosINE where Provincia = -1" 'solo para la estructura
            Dim comandoTablaOriginal As New SqlClient.SqlCommand(sSqlTablaOriginal, db)
            Dim adaptadorTablaOriginal As New SqlClient.SqlDataAdapter(comandoTablaOriginal)
            ' The builder supplies the INSERT command that Update runs for each row added to
            ' TablaConsultaOriginal.
            Dim constructorTablaOriginal As New SqlClient.SqlCommandBuilder(adaptadorTablaOriginal)
            Dim TablaConsultaOriginal As New DataTable

            'con el adaptador llenamos la tabla temp de aqui
            adaptadorTablaOriginal.Fill(TablaConsultaOriginal)

            Dim hoja As String = "dic11"

            Dim ParaRellenar As New DataTable

            ' HDR=NO treats the sheet's first row as data too. IMEX=1 reads mixed columns as text,
            ' so cells are compared as strings below.
            Dim ruta As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & AppPath(True) & "MunicipiosINE.xls;Extended Properties='Excel 8.0;HDR=NO;IMEX=1'"


            Dim dataAdapterEstaHoja As New System.Data.OleDb.OleDbDataAdapter("SELECT * FROM [" & hoja & "$]", ruta)
            ParaRellenar = New DataTable
            dataAdapterEstaHoja.Fill(ParaRellenar)

            For Each row As Object In ParaRellenar.Rows
                ' Only rows whose first cell is exactly "1" are imported. Cells 1 to 4 map to
                ' Provincia, Municipio, DC and Nombre, and DC text is converted by its int column.
                If Not row(0).ToString = "1" Then Continue For
                Dim rowDatosExcel As DataRow = TablaConsultaOriginal.NewRow()
                rowDatosExcel.Item("Provincia") = row(1).ToString
                rowDatosExcel.Item("Municipio") = row(2).ToString
                rowDatosExcel.Item("DC") = row(3).ToString
                rowDatosExcel.Item("Nombre") = row(4).ToString
                TablaConsultaOriginal.Rows.Add(rowDatosExcel)
            Next

            ' The delete runs only after the sheet has been read, so a failure opening or reading
            ' the file leaves the old rows in place.
            Try
                Dim sSql As String = "delete from MunicipiosINE"
                Dim comando As New SqlClient.SqlCommand(sSql, db)
                comando.ExecuteNonQuery()
            Catch ex As Exception
                ':::that´s life
            End Try

            'hay que guardar las escrituras y las lecturas del archivo
            adaptadorTablaOriginal.Update(TablaConsultaOriginal)

            Cursor = Cursors.Default
            MessageBox.Show("Proceso completado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
End Class
