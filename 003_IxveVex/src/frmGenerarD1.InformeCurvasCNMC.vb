' Builds a quarterly CSV that counts integrated meters and their billed hourly curve records for
' each month, distributor, retailer (comercializadora) and access tariff. For each of the
' quarter's three months it runs three grouped SQL queries: active supplies, curve records by
' obtention indicator, and distinct CUPS with curves. It then walks the supply groups, runs one
' extra count per group and collects an InformeCurvas row for each. All rows are written to one
' file only after every month is loaded. Form-level state drives it: anio and trimestre, the
' shared connection db, CodigoEmpresa, nombreBDTM, campoFechaAlta, bControlar, and the progress
' text read by the background worker.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Threading
Imports System.Text

Partial Public Class frmGenerarD1
    Inherits Form

#Region "Informe Contadores Integrados Trimestral CNMC"


    ''' <summary>
    ''' Produces the file in one pass: choose the months, run the queries for each month, fill one
    ''' InformeCurvas per retailer/tariff group, then write the CSV. Errors from single group counts
    ''' go into lErrores and are shown together at the end. An error anywhere else stops the run
    ''' with a message box.
    ''' </summary>
    Private Sub GeneraInformeCurvasTrimestralCNMC()

        Dim fic As Stream = Nothing
        Dim sw As StreamWriter = Nothing

        ' The busy flag stays True for the whole run. Both the Catch and the Finally set it back
        ' to False, so it is also cleared when the method leaves early through Exit Sub.
        GenerandoFichero = True

        Try
            Dim lErrores As String = ""

            Dim index As Integer = 0

            Dim da As SqlDataAdapter

            Dim dt As DataTable
            Dim dataViewCurvas As DataView

            Dim dataView12h As DataView

            ' Copies the quarter into locals so the month dates, the Ano column and the file name
            ' all use the same year and quarter, even if the form fields change while this runs.
            Dim anoTrimestre As Integer = anio
            Dim numTrimestre As Integer = trimestre
            '************************************************************************************************************
            'Bucle para recorrer los 3 meses del trimestre.
            '************************************************************************************************************

            Dim i As Integer
            Dim k As Integer

            Dim lMesTrimestre As New List(Of Integer)

            ' Quarter n maps to months 3n-2 to 3n. For example, trimestre 3 gives months 7, 8 and
            ' 9, in that order. The loop and the CSV rows follow this order.
            Select Case numTrimestre
                Case Is = 1
                    lMesTrimestre.Add(1)
                    lMesTrimestre.Add(2)
                    lMesTrimestre.Add(3)
                Case Is = 2
                    lMesTrimestre.Add(4)
                    lMesTrimestre.Add(5)
                    lMesTrimestre.Add(6)
                Case Is = 3
                    lMesTrimestre.Add(7)
                    lMesTrimestre.Add(8)
                    lMesTrimestre.Add(9)
                Case Is = 4
                    lMesTrimestre.Add(10)
                    lMesTrimestre.Add(11)
                    lMesTrimestre.Add(12)
                ' Any quarter outside 1 to 4 stops before any query runs or any file is created.
                ' The Finally still resets GenerandoFichero.
                Case Else
                    MessageBox.Show("El trimestre introducido no es válido.")
                    Exit Sub
            End Select


            Dim sqlCm As New SqlCommand

            'CARGAS COMERCIALIZADORAS
            Dim dtComer As DataTable

            sSql = "select * from comercializadoras where empresa=@Empresa"
            sqlCm = New SqlCommand(sSql, db)
            sqlCm.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            dtComer = New DataTable

            da = New SqlDataAdapter(sqlCm)
            da.Fill(dtComer)

            'CARGAS TARIFAS PEAJE

            Dim dtTarifas As DataTable

            Dim DesdeTrimestre As Date
            Dim HastaTrimestre As Date

            DesdeTrimestre = New Date(anoTrimestre, lMesTrimestre.Item(0), 1)
            HastaTrimestre = New Date(anoTrimestre, lMesTrimestre.Item(2), 1).AddMonths(1)


            sSql = "select * from estructuratarifaspeajes where empresa=@Empresa and periodosfacturas< 3"
            sqlCm = New SqlCommand(sSql, db)
            sqlCm.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            dtTarifas = New DataTable

            da = New SqlDataAdapter(sqlCm)
            da.Fill(dtTarifas)

            Dim oInforme As InformeCurvas

            Dim Distribuidora As String = ""

            ' Reads the company's OFICIO value. It fills the DIS column of every row and is part
            ' of the output file name.
            Dim Cmd As New SqlCommand("SELECT OFICIO FROM EMPRESA WHERE CODIGOEMPRESA=@Empresa", db)
            Cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Cmd.CommandTimeout = 0
            ' SqlDataAdapter.Fill opens a closed connection itself and closes it again afterwards,
            ' but ExecuteScalar does not. So the connection is opened here, and it stays open for
            ' the per-group ExecuteScalar calls later on.
            If Not db.State = ConnectionState.Open Then

                db.Open()

            End If
            Distribuidora = Cmd.ExecuteScalar.ToString

            'Cargar Objeto con los datos del Informe
            Dim lInformes As New List(Of InformeCurvas)

            'Precargar Cabecera
            Dim cabecera As String = ""

            ' Column order must match the field order in the WriteLine below. Both use semicolons
            ' as separators.
            cabecera = "ANO;MES;DIS;COM;PEAJE;NUM_CONT_TOTAL;NUM_CONT_INT;NUM_CCH_FACT;REG_HOR_TOTAL;REG_HOR_EST1;REG_HOR_EST2;REG_HOR_EST3;REG_HOR_EST4;REG_HOR_EST5;REG_HOR_EST6"

            ' index goes back to 0 at the start of each month, so the progress value counts from 1
            ' up to the number of groups again for every month.
            For Each m As Integer In lMesTrimestre
                index = 0
                bProgresoActualFicheroTrimestral = "Cargando datos para Generar el Mes " & m
                bgGeneraInformeTrimestralCNMC.ReportProgress(index)

                Dim DesdeMes As Date
                Dim HastaMes As Date

                ' Each month is the half-open range from day 1 to day 1 of the next month. For
                ' month 12 AddMonths rolls into January of the next year, for example 1 Dec to 1
                ' Jan.
                DesdeMes = New Date(anoTrimestre, m, 1)
                HastaMes = New Date(anoTrimestre, m, 1).AddMonths(1)

                ' One row per retailer code (emppeaje) and tariff, with the number of supplies
                ' counted as Clientes. Supplies count when they are at most 15 kW, started with
                ' the retailer before the month ends (or have no start date), and are either
                ' active or left after the month began. If a tariff-change history row
                ' (cambiotd=1) exists with a transfer date after the month start, its older tariff
                ' is used instead of the current one. Groups with no retailer Entidad, no retailer
                ' code or no tariff are left out.
                sSql = "select a.emppeaje as ComercializadoraInterna, " & _
                        "(case isnull([abonados historico].empresa,0) when 0 then a.tarifapeaje else [abonados historico].tarifapeaje end) as CodigoTarifa, " & _
                        "t.descripcion as NombreTarifa, " & _
                        "count(a.empresa) as Clientes, " & _
                        "c.Entidad as CodigoComercializadora " & _
                        "from abonados a left join [abonados historico] on a.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and a.codabonado=[abonados historico].codabonado " & _
                        "and @FechaBajaTope<[abonados historico].fechatraspaso " & _
                        "left join estructuratarifaspeajes t on (case isnull([abonados historico].empresa,0) when 0 then a.empresa else [abonados historico].empresa end)=t.empresa and (case isnull([abonados historico].empresa,0) when 0 then a.tarifapeaje else [abonados historico].tarifapeaje end)=t.tarifa " & _
                        "left join comercializadoras c on a.empresa=c.empresa and a.emppeaje=c.codigo " & _
                        "where a.Empresa = @EMPRESA AND a.PCKW_AB <= 15 " & _
                        "and (a.FechaAltaComer < @FechaAltaTope  OR a.FechaAltaComer IS NULL) " & _
                        "AND ((a.CondaBo='Alta') OR ((a.Fechabaja is not null and a.FechaBaja > @FechaBajaTope))) " & _
                        "AND NOT A.EMPPEAJE IS NULL " & _
                        "and NOT ISNULL(C.ENTIDAD,'') ='' " & _
                        "AND NOT A.tarifapeaje IS NULL " & _
                        "group by  a.emppeaje, (case isnull([abonados historico].empresa,0) when 0 then a.tarifapeaje else [abonados historico].tarifapeaje end), t.descripcion, c.Entidad " & _
                        "order by a.emppeaje, (case isnull([abonados historico].empresa,0) when 0 then a.tarifapeaje else [abonados historico].tarifapeaje end)"

                sqlCm = New SqlCommand(sSql, db)
                sqlCm.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                ' Date.Parse takes the month bounds as text converted from the Date values.
                ' @FechaAltaTope is the start of the next month and @FechaBajaTope is the start of
                ' this month.
                sqlCm.Parameters.Add("@FechaAltaTope", SqlDbType.DateTime).Value = Date.Parse(HastaMes)
                sqlCm.Parameters.Add("@FechaBajaTope", SqlDbType.DateTime).Value = Date.Parse(DesdeMes)

                dt = New DataTable

                da = New SqlDataAdapter(sqlCm)
                da.Fill(dt)

                'Cargar Curvas
                sSql = "select (case isnull([abonados historico].empresa,0) when 0 then a.tarifapeaje else [abonados historico].tarifapeaje end) as TarifaPeaje, a.EmpPeaje, " &
                          "c.indicadorobtencion, count(*) aS Registros " &
                          "from " & nombreBDTM & ".dbo.CCH_FACT as c                                                        " &
                          "	inner join abonados as a                                                " &
                          "		on convert(int,c.cliente)= a.codabonado                                           " &
                          "		and c.empresa=a.empresa                                                           " &
                          "	inner join EstadoTelegestionCUPS E                                         " &
                          "		on a.empresa=E.empresa                                                            " &
                          "		and a.CUPS=E.CUPS                                                                 " &
                          "		and 1=E.Estado                                                                    " &
                          "	inner join Contadores Cont                                                 " &
                          "		on a.Empresa=Cont.Empresa                                                         " &
                          "		and a.CodAbonado=Cont.Abonado                                                     " &
                          "		and 1=cont.TIpoAparato                                                            " &
                          "		and 1=cont.ClaseAparato                                                           " &
                          "		and 1=Cont.SituacionTG                                                            " &
                          "left join [abonados historico] on c.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and convert(int,c.cliente)=[abonados historico].codabonado and c.fechamed<[abonados historico].fechatraspaso " &
                          "   where                                                                         " &
                          "a.PCKW_AB <= 15 and " &
                          "C.Empresa = @EMPRESA                                                            " & _
                          "	    and (a.FechaAltaComer < @FechaAltaTope  OR a.FechaAltaComer IS NULL)                        " & _
                          "	    AND ((a.CondaBo='Alta'  ) OR ((a.Fechabaja is not null and a.FechaBaja > @FechaBajaTope ) ))   " &
                          "	    AND E.FECHACREACION <=@FechaAltaTope                                                    " &
                          "	    and fechamed <= @HastaCCH and fechamed >=@DesdeCCH                            group by (case isnull([abonados historico].empresa,0) when 0 then a.tarifapeaje else [abonados historico].tarifapeaje end), a.EmpPeaje, c.indicadorobtencion                                    order by (case isnull([abonados historico].empresa,0) when 0 then a.tarifapeaje else [abonados historico].tarifapeaje end), a.EmpPeaje, IndicadorObtencion"

                ' The curve query counts CCH_FACT records from the nombreBDTM database for each
                ' tariff, retailer and obtention indicator. Only supplies with an active
                ' telemanagement state created by the month end are included, with a meter that
                ' matches the three fixed type, class and situation values. The history join uses
                ' each record's own fechamed, so a record taken before a tariff change counts
                ' under the old tariff. Timeout 0 removes the command time limit.
                Dim comm As New SqlCommand(sSql, db)
                comm.CommandTimeout = 0
                comm.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                comm.Parameters.Add("@FechaAltaTope", SqlDbType.DateTime).Value = Date.Parse(HastaMes)
                comm.Parameters.Add("@FechaBajaTope", SqlDbType.DateTime).Value = Date.Parse(DesdeMes)
                ' The curve window is given as text: the date followed by a time. It runs
                ' inclusively from 01:00 on day 1 to 00:00 on day 1 of the next month. For May
                ' that is 1 May 01:00 through 1 June 00:00, so midnight at the end of the month is
                ' included and midnight at its start is not.
                comm.Parameters.Add("@DesdeCCH", SqlDbType.DateTime).Value = Date.Parse(DesdeMes) & " 01:00"
                comm.Parameters.Add("@HastaCCH", SqlDbType.DateTime).Value = Date.Parse(HastaMes) & " 00:00"


                Dim dat As New SqlDataAdapter(comm)

                Dim dat1 As New DataTable
                dat.Fill(dat1)
                dataViewCurvas = New DataView(dat1)

                ' Same filters and window as the curve query, but grouped only by retailer and
                ' tariff. Column 2 (CUPSconCCH) counts distinct CUPS that have curves and column 3
                ' (TotalRegistrosCCH) counts all their records. The code below reads these two
                ' columns by position.
                sSql = "select a.EmpPeaje, (case isnull([abonados historico].empresa,0) when 0 then a.tarifapeaje else [abonados historico].tarifapeaje end) as TarifaPeaje, count(distinct c.CUPS) as CUPSconCCH, count(*) as TotalRegistrosCCH " &
                        "from " & nombreBDTM & ".dbo.CCH_FACT as c                                                        " &
                        "	inner join abonados as a                                                " &
                        "		on convert(int,c.cliente)= a.codabonado                                           " &
                        "		and c.empresa=a.empresa                                                           " &
                        "left join [abonados historico] on c.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and convert(int,c.cliente)=[abonados historico].codabonado and c.fechamed<[abonados historico].fechatraspaso " &
                        "	inner join EstadoTelegestionCUPS E                                         " &
                        "		on a.empresa=E.empresa                                                            " &
                        "		and a.CUPS=E.CUPS                                                                 " &
                        "		and 1=E.Estado                                                                    " &
                        "	inner join Contadores Cont                                                 " &
                        "		on a.Empresa=Cont.Empresa                                                         " &
                        "		and a.CodAbonado=Cont.Abonado                                                     " &
                        "		and 1=cont.TIpoAparato                                                            " &
                        "		and 1=cont.ClaseAparato                                                           " &
                        "		and 1=Cont.SituacionTG                                                               where                                                                         " &
                        "C.Empresa = @EMPRESA                                                     " & _
                        "	    and (a.FechaAltaComer < @FechaAltaTope  OR a.FechaAltaComer IS NULL)                        " & _
                        "	    AND ((a.CondaBo='Alta'  ) OR ((a.Fechabaja is not null and a.FechaBaja > @FechaBajaTope ) ))   " &
                        "	    AND E.FECHACREACION <=@FechaAltaTope                                                    " &
                        "	    and fechamed <= @HastaCCH and fechamed >=@DesdeCCH and a.PCKW_AB <= 15 " &
                        " group by a.EmpPeaje, (case isnull([abonados historico].empresa,0) when 0 then a.tarifapeaje else [abonados historico].tarifapeaje end)"

                ' Gets its own parameter set with the same values as the curve query, so both
                ' views describe the same supplies and the same hours.
                Dim comm2 As New SqlCommand(sSql, db)
                comm2.CommandTimeout = 0

                comm2.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                comm2.Parameters.Add("@FechaAltaTope", SqlDbType.DateTime).Value = Date.Parse(HastaMes)
                comm2.Parameters.Add("@FechaBajaTope", SqlDbType.DateTime).Value = Date.Parse(DesdeMes)
                comm2.Parameters.Add("@DesdeCCH", SqlDbType.DateTime).Value = Date.Parse(DesdeMes) & " 01:00"
                comm2.Parameters.Add("@HastaCCH", SqlDbType.DateTime).Value = Date.Parse(HastaMes) & " 00:00"

                Dim dat2 As New SqlDataAdapter(comm2)
                Dim dat3 As New DataTable

                dat2.Fill(dat3)
                ' Both result tables are kept as DataViews so each group can filter them in memory
                ' instead of running these two queries again for every group.
                dataView12h = New DataView(dat3)
                Dim t12 As Integer = 0

                ' With t12 at 0, Sleep only gives up the rest of the thread's time slice. It does
                ' not add any delay.
                Thread.Sleep(t12)
                '************************************************************************************************************
                'Bucle que recorre las Comercializadoras y Tarifas.
                '************************************************************************************************************
                For i = 0 To dt.Rows.Count - 1
                    ' Progress is reported as 1-based: the first group shows "1 de N". The text is
                    ' set before ReportProgress so whoever handles the progress event reads the
                    ' current group.
                    index = i + 1
                    bProgresoActualFicheroTrimestral = index & " de " & dt.Rows.Count & vbNewLine
                    bProgresoActualFicheroTrimestral &= "Mes: " & m & ". Comercializadora: " & dt.Rows(i).Item("CodigoComercializadora") & ". Tarifa: " & dt.Rows(i).Item("NombreTarifa")
                    bgGeneraInformeTrimestralCNMC.ReportProgress(index)


                    Dim NumContTotal As Integer

                    ' Clientes comes from count(), so groups with no supplies are skipped and give
                    ' no CSV row.
                    NumContTotal = CInt(dt.Rows(i).Item("Clientes"))

                    If NumContTotal > 0 Then


                        oInforme = New InformeCurvas

                        oInforme.Ano = anoTrimestre

                        ' The month is padded to two digits, for example 7 becomes "07" and 11
                        ' stays "11".
                        If m > 9 Then
                            oInforme.Mes = m.ToString
                        Else
                            oInforme.Mes = "0" & m.ToString
                        End If

                        oInforme.Dis = Distribuidora
                        oInforme.Com = dt.Rows(i).Item("CodigoComercializadora")

                        Dim Peaje As String

                        Dim dtview As DataTable

                        Dim idxr As Integer

                        If m = 5 Then idxr = 0

                        ' The tariff name is normalised by removing dots, every letter A, spaces
                        ' and every letter N. For example, "2.0DHA" becomes "20DH" (code 2) and
                        ' "3.0TD VE" becomes "30TDVE" (code 24).
                        Peaje = Replace(Replace(Replace(Replace(dt.Rows(i).Item("NombreTarifa").ToString, ".", ""), "A", ""), " ", ""), "N", "")

                        ' Maps the normalised tariff name to the numeric PEAJE code written in the
                        ' CSV.
                        Select Case Peaje
                            Case Is = "20"
                                oInforme.Peaje = 1
                            Case Is = "20DH", "20HD", "20DHA", "20ADH"
                                oInforme.Peaje = 2
                            Case Is = "20DHS", "20HDS"
                                oInforme.Peaje = 3
                            Case Is = "21"
                                oInforme.Peaje = 4
                            Case Is = "21DH", "21HD", "21DHA", "21ADH"
                                oInforme.Peaje = 5
                            Case Is = "21DHS", "21HDS"
                                oInforme.Peaje = 6
                            Case Is = "31"
                                oInforme.Peaje = 11
                            Case Is = "20TD"
                                oInforme.Peaje = 18
                            Case Is = "30TD"
                                oInforme.Peaje = 19
                            Case Is = "61TD"
                                oInforme.Peaje = 20
                            Case Is = "62TD"
                                oInforme.Peaje = 21
                            Case Is = "63TD"
                                oInforme.Peaje = 22
                            Case Is = "64TD"
                                oInforme.Peaje = 23
                            Case Is = "30TDVE"
                                oInforme.Peaje = 24
                            Case Is = "61TDVE"
                                oInforme.Peaje = 25
                            ' A name that matches no case sets no Peaje, so the row keeps whatever
                            ' Peaje a new InformeCurvas starts with.
                            Case Else

                                Dim Etiq As Integer = 0

                        End Select

                        oInforme.NumContTotal = NumContTotal


                        ' Counts distinct CUPS in this exact retailer/tariff group that have an
                        ' active telemanagement state created before the month end. It uses the
                        ' same power, activity and history-tariff rules as the group query, but
                        ' the start-date column comes from campoFechaAlta, which is concatenated
                        ' into the SQL text.
                        sSql = "select count(distinct a.CUPS) from abonados a " &
                               "left join [abonados historico] on a.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and a.codabonado=[abonados historico].codabonado " &
                               "and @DesdeMes<[abonados historico].fechatraspaso " &
                               "where a.Empresa = @Empresa And " & "a.PCKW_AB <= 15 " &
                               " and (case isnull([abonados historico].empresa,0) when 0 then a.tarifapeaje else [abonados historico].tarifapeaje end)=@CodigoTarifa " & "and a.Emppeaje=@ComercializadoraInterna " & "and (" & campoFechaAlta & " < @HastaMes  OR " & campoFechaAlta & " IS NULL) AND ((a.CondaBo='Alta'  ) OR ((a.Fechabaja is not null and a.FechaBaja >@DesdeMes ) )) " & _
                               "and a.CUPS in (SELECT CUPS FROM ESTADOTELEGESTIONCUPS WHERE EMPRESA=@Empresa AND ESTADO=1 AND FECHACREACION <@HastaMes)"

                        'Cargar campo Comercializadora
                        Dim CodigoComercializadora As String = dt.Rows(i).Item("CodigoComercializadora")

                        sqlCm = Nothing
                        sqlCm = New SqlCommand(sSql, db)                                 'Habilitar con SQL Azure
                        sqlCm.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                        ' The tariff and retailer values come from the group row itself, so this
                        ' count matches that row's keys whatever their data type.
                        sqlCm.Parameters.AddWithValue("@CodigoTarifa", dt.Rows(i).Item("CodigoTarifa"))
                        sqlCm.Parameters.AddWithValue("@ComercializadoraInterna", dt.Rows(i).Item("ComercializadoraInterna"))
                        sqlCm.Parameters.Add("@DesdeMes", SqlDbType.DateTime).Value = DesdeMes
                        sqlCm.Parameters.Add("@HastaMes", SqlDbType.DateTime).Value = HastaMes

                        sqlCm.CommandTimeout = 0

                        ' If the count fails, totalSql stays 0. The message is added to lErrores
                        ' and the group is still written, with NUM_CONT_INT set to 0.
                        Dim totalSql As Integer = 0
                        Try
                            totalSql = sqlCm.ExecuteScalar

                        Catch ex As Exception
                            ' Errors are gathered here and shown in one message after the file is
                            ' written, instead of stopping the whole quarter.
                            lErrores = lErrores & ex.Message & vbNewLine
                        Finally
                            sqlCm.Dispose()
                            sqlCm = Nothing
                            ' Each group's command is disposed and memory is released straight
                            ' away, because this step runs once for every group of every month.
                            GC.Collect()
                            LiberarMemoria()
                            Thread.Sleep(t12)
                        End Try

                        oInforme.NumContInt = totalSql

                        ' Restricts the CUPS-with-curves view to the current retailer code and
                        ' tariff, so at most the matching grouped row remains.
                        dataView12h.RowFilter = "EmpPeaje=" & dt.Rows(i).Item("ComercializadoraInterna") & " and TarifaPeaje=" & dt.Rows(i).Item("CodigoTarifA")

                        Dim registros As Integer = 0
                        Try
                            If dataView12h.ToTable.Rows.Count = 0 Then
                                oInforme.NumCCHFact = 0
                                oInforme.RegHorTotal = 0
                            Else
                                ' Position 2 is CUPSconCCH. For example, 120 CUPS with curves in
                                ' the group gives NUM_CCH_FACT 120.
                                oInforme.NumCCHFact = CInt(dataView12h.ToTable.Rows(0).Item(2))

                                ' When bControlar is set, NUM_CCH_FACT is capped at NUM_CONT_INT.
                                ' For example, 120 CUPS with curves but 100 integrated meters
                                ' gives 100.
                                If bControlar Then

                                    If oInforme.NumCCHFact > oInforme.NumContInt Then
                                        oInforme.NumCCHFact = oInforme.NumContInt

                                    End If

                                End If
                                ' Position 3 is TotalRegistrosCCH, which becomes REG_HOR_TOTAL.
                                oInforme.RegHorTotal = CInt(dataView12h.ToTable.Rows(0).Item(3))
                            End If
                        Catch ex As Exception
                            lErrores = lErrores & ex.Message & vbNewLine
                        End Try


                        ' Applies the same retailer/tariff filter to the curve view. The result is
                        ' one row for each obtention indicator present in that group.
                        dataViewCurvas.RowFilter = "EmpPeaje=" & dt.Rows(i).Item("ComercializadoraInterna") & " and TarifaPeaje=" & dt.Rows(i).Item("CodigoTarifA")

                        dtview = dataViewCurvas.ToTable

                        ' Indicators 1 to 6 fill REG_HOR_EST1 to REG_HOR_EST6. Other indicator
                        ' values are ignored. An indicator with no row leaves its field at the
                        ' starting value of InformeCurvas.
                        For k = 0 To dtview.Rows.Count - 1
                            Select Case dtview.Rows(k).Item("IndicadorObtencion")
                                Case Is = 1
                                    oInforme.RegHorEst1 = CInt(dtview.Rows(k).Item("Registros"))
                                Case Is = 2
                                    oInforme.RegHorEst2 = CInt(dtview.Rows(k).Item("Registros"))
                                Case Is = 3
                                    oInforme.RegHorEst3 = CInt(dtview.Rows(k).Item("Registros"))
                                Case Is = 4
                                    oInforme.RegHorEst4 = CInt(dtview.Rows(k).Item("Registros"))
                                Case Is = 5
                                    oInforme.RegHorEst5 = CInt(dtview.Rows(k).Item("Registros"))
                                Case Is = 6
                                    oInforme.RegHorEst6 = CInt(dtview.Rows(k).Item("Registros"))

                            End Select

                        Next


                        ' Rows are added month by month in the group query's order (retailer code,
                        ' then tariff), and the file keeps that order.
                        lInformes.Add(oInforme)

                    End If

                Next i

                ' Releases the month's group table before the next month's queries run.
                dt.Dispose()
                dt = Nothing
                LiberarMemoria()

            Next m


            Dim oInforme1 As InformeCurvas

            'CREAR EL FICHERO
            Dim txt As String = ""
            Dim txtNomFich As String

            ' The name joins the upper-cased distributor, the year and the quarter with a T, such
            ' as "T3" for the third quarter. It is saved as a .csv under AppPath(True).
            txtNomFich = "CONTADORESINTEGRADOS_" & Distribuidora.ToUpper & "_" & anoTrimestre & "T" & numTrimestre
            txt = AppPath(True) & txtNomFich & ".csv"



            'Abrir fichero
            Try
                ' File.Create replaces any existing file with the same name. If that fails, for
                ' example because the file is open elsewhere, the method stops and nothing is
                ' written.
                fic = File.Create(txt)

            Catch ex As Exception
                MessageBox.Show("No se puede sobrescribir el fichero ya que está abierto.", "Welnerio")
                Exit Sub

            End Try

            ' ASCII encoding writes any non-ASCII character, such as an accented letter in the
            ' distributor value, as a question mark.
            sw = New StreamWriter(fic, Encoding.ASCII)

            sw.WriteLine(cabecera)


            ' Writes one line per collected row, with the fields in the same order as the header.
            For Each oInforme1 In lInformes

                sw.WriteLine(oInforme1.Ano & ";" & oInforme1.Mes & ";" & oInforme1.Dis & ";" & oInforme1.Com & ";" & oInforme1.Peaje & ";" & oInforme1.NumContTotal & ";" & oInforme1.NumContInt & ";" & oInforme1.NumCCHFact & ";" & oInforme1.RegHorTotal & ";" & oInforme1.RegHorEst1 & ";" & oInforme1.RegHorEst2 & ";" & oInforme1.RegHorEst3 & ";" & oInforme1.RegHorEst4 & ";" & oInforme1.RegHorEst5 & ";" & oInforme1.RegHorEst6)

            Next
            sw.Close()
            fic.Close()

            GenerandoFichero = False

            ' Shown only after the file is complete. Failed counts appear in the file as 0 values,
            ' not as missing rows.
            If lErrores <> "" Then MessageBox.Show(lErrores, "Welnerio")

        Catch ex As Exception

            ' Any error that was not caught in an inner block ends the run here. Whatever was
            ' already written is closed, and the file may be incomplete.
            MessageBox.Show(ex.Message, "Welnerio")

            If sw IsNot Nothing Then sw.Close()
            If fic IsNot Nothing Then fic.Close()

            GenerandoFichero = False

        Finally
            ' Runs on every exit path, including the early Exit Sub calls, so the writer and file
            ' are closed and the busy flag is always cleared.
            If sw IsNot Nothing Then sw.Close()
            If fic IsNot Nothing Then fic.Close()

            GenerandoFichero = False

        End Try

    End Sub

#End Region

End Class
