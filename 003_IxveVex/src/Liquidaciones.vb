''' <summary>
''' Builds, for one client and billing period, a DataSet of hourly tables (Fecha plus Hora1 to
''' Hora25) that hold prices, consumption and costs, and logs problems to logErroresExportaLiqui
''' rather than throwing. CargarCostesDataSet fixes the date range from meter readings, loads one
''' price table per concept and sums them into CMF. It then multiplies prices by a consumption
''' curve, built by Curvas from dbTM or read from profile rows, into "Coste - " tables and a
''' Liquidacion total. Many tables are paired by row position rather than by date, so every source
''' must cover the same days in the same order. The db connection must be open on entry, because a
''' scalar query runs before any code opens it.
''' </summary>
Module Liquidaciones

    Dim ds As DataSet

    ''' <summary>
    ''' Returns the DataSet built for client Cliente in reading period Periodo of year Año. It
    ''' returns Nothing when the client has no indexed group, no indexed concepts or no single
    ''' reading for that period. Any exception is caught at the end and logged, and the function
    ''' then returns whatever had been added to the local ds so far. That is Nothing if the failure
    ''' came before ds was created. Table names are the contract with callers: concept tables, CMF,
    ''' CostesFinales, ConsumoPerfilado, the "Coste - ..." tables, Liquidacion, PreciosATREnergia
    ''' and CosteATREnergia.
    ''' </summary>
    Function CargarCostesDataSet(Cliente As Integer, Año As Integer, Periodo As Integer) As DataSet
        Dim Desde As Date
        ' The local ds hides the module field of the same name, so everything built here lives
        ' only in the returned object.
        Dim ds As DataSet = Nothing

        ' dt records every concept name put in ds, with Propio set to N for concepts loaded from
        ' the price tables and S for the company's own fixed-amount and percentage concepts. The
        ' cost loop later looks a table name up here to choose between plain and loss-elevated
        ' consumption.
        Dim dt As New DataTable
        dt.Columns.Add("Concepto", Type.GetType("System.String"))
        dt.Columns.Add("Propio", Type.GetType("System.String"))

        Try
            ' Reads the client's indexed group and distributor in one query. Both keep -1 unless
            ' exactly one row comes back with a non-null value, so a duplicated or missing client
            ' row is treated the same as an unassigned group.
            Dim comandotemp As New SqlClient.SqlCommand("SELECT G.INDEXADOGRUPO, EMPPEAJE AS DISTRIBUIDORA FROM ABONADOS A INNER JOIN TARIFASMLGRUPOS G ON A.EMPRESA=g.EMPRESA AND A.TARIFACUALIFICADO=G.TARIFAML AND A.GRUPOML=G.GRUPOTARIFA WHERE A.EMPRESA=@EMPRESA AND A.CODABONADO=@CLIENTE", db)
            comandotemp.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            comandotemp.Parameters.Add("@CLIENTE", SqlDbType.Int).Value = Cliente
            Dim datatemp As New SqlClient.SqlDataAdapter(comandotemp)
            Dim tablatemp As New DataTable
            datatemp.Fill(tablatemp)
            Dim GrupoIndexado As Integer = -1
            If tablatemp.Rows.Count = 1 Then
                If Not tablatemp.Rows(0).Item("INDEXADOGRUPO") Is System.DBNull.Value Then
                    GrupoIndexado = tablatemp.Rows(0).Item("INDEXADOGRUPO")
                End If
            End If
            Dim Distribuidora As Integer = -1
            If tablatemp.Rows.Count = 1 Then
                If Not tablatemp.Rows(0).Item("DISTRIBUIDORA") Is System.DBNull.Value Then
                    Distribuidora = tablatemp.Rows(0).Item("DISTRIBUIDORA")
                End If
            End If

            ' Without a group nothing else can be priced, so the build stops here with a logged
            ' message. The distributor may still be -1 later, which only means no date-criteria
            ' row will match it.
            If GrupoIndexado = -1 Then
                logErroresExportaLiqui += "El cliente no tiene asociado un grupo indexado." & vbCrLf
                Return Nothing
            End If


            Dim comandoP As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT * FROM REMUNERACIONESOPERADORES WHERE EMPRESA=@EMPRESA", db)
            comandoP.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            Dim dataP As New SqlClient.SqlDataAdapter(comandoP)
            Dim tablaP As New DataTable
            dataP.Fill(tablaP)
            ' The company's operator remuneration rows are refreshed into dvRemuneraciones on
            ' every call, before the remuneration tables further down are built.
            dvRemuneraciones = New DataView(tablaP)

            ' Client detail row with calendar, access tariff, programming unit, deviation mode,
            ' telemanagement status and the tariff from the history entry flagged as a tariff
            ' change. All joins are LEFT joins, so missing related data shows up as DBNull instead
            ' of removing the row. Later code reads table.Rows(0) directly, so the client must
            ' exist in ABONADOS.
            Dim sql As String = "SELECT A.EMPRESA, A.CODABONADO, " & _
                                " A.NOMBREABONADO, " & _
                                " 	P.CODIGO AS Tarifa, P.tEXTO AS NombreTarifa, A.PERIODOFACTURACION, " & _
                                "   U.CALENDARIO, A.UNIDADPROGRAMACION, C.DESCRIPCION AS NOMBRECALENDARIO, A.EMPPEAJE AS DISTRIBUIDORA, A.MODODESVIO, STG.CODIGOOFICIAL as Telegestionado,tarifasaccesoCNE.tarifaXML as tarifapeajeAnterior " & _
                                "     FROM ABONADOS A " & _
                                "  	LEFT JOIN POOLUP U " & _
                                "   	ON A.EMPRESA=U.EMPRESA " & _
                                " 	AND A.UNIDADPROGRAMACION=U.CODIGO " & _
                                "  left join tipo_calendario c " & _
                                "       on u.empresa=c.empresa " & _
                                "       and u.calendario=c.tipo_calendario " & _
                                " left join tarifaspeajes p " & _
                                "       on A.empresa=p.empresa " & _
                                "       and A.TARIFAPEAJE=p.codigo " & _
                                "  left join contadores con " & _
                                "       on a.empresa=con.empresa " & _
                                "       and a.codabonado=con.abonado " & _
                                "       and 1=con.tipoaparato and 1=con.claseaparato " & _
                                " left join situacionestelegestion stg " & _
                                "       on con.empresa=stg.empresa and con.situaciontg=stg.codigo " & _
                                " LEFT JOIN [abonados historico] on a.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and a.codabonado=[abonados historico].codabonado " & _
                                " LEFT JOIN tarifasaccesoCNE on [abonados historico].tarifapeaje = tarifasaccesoCNE.Codigo" & _
                                " WHERE A.EMPRESa = @empresa " & _
                                " 	AND a.CODABONADO=@codabonado  "

            Dim comando As SqlClient.SqlCommand = New SqlClient.SqlCommand(sql, db)

            comando.Parameters.Add("@empresa", SqlDbType.Int).Value = IxveVex.Datos.CodigoEmpresa
            comando.Parameters.Add("@codabonado", SqlDbType.Int).Value = Cliente

            ' A CommandTimeout of zero removes the time limit for this query.
            comando.CommandTimeout = 0

            Dim data As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(comando)
            Dim table As DataTable = New DataTable
            data.Fill(table)

            'Obtención de lso grupos indexados asociados a la empresa
            comando = New SqlClient.SqlCommand("SELECT * FROM INDEXADOGRUPO WHERE EMPRESA=@EMPRESA AND CODIGOGRUPO=@GRUPO", db)
            comando.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            comando.Parameters.Add("@GRUPO", SqlDbType.Int).Value = GrupoIndexado
            Dim dataG As New SqlClient.SqlDataAdapter(comando)
            Dim tablaG As New DataTable
            dataG.Fill(tablaG)
            Dim Pagosporcapacidad As Boolean = False
            ' Group settings come from the single INDEXADOGRUPO row, and with no row the later
            ' reads of tablaG.Rows(0) fail into the Catch. Pagosporcapacidad becomes True when the
            ' flag is null or starts with P in any case. It is False otherwise, or when the row
            ' count is not one. True rebuilds PC3 from tariff periods below; False reads PC3
            ' totals like any other concept.
            If tablaG.Rows.Count = 1 Then
                If Not tablaG.Rows(0).Item("PAGOSPORCAPACIDAD") Is System.DBNull.Value Then
                    If tablaG.Rows(0).Item("PAGOSPORCAPACIDAD").ToString.ToUpper.Substring(0, 1) = "P" Then
                        Pagosporcapacidad = True
                    End If
                Else
                    Pagosporcapacidad = True
                End If

                ' A null deviation type is set to E in the in-memory row only, so the later
                ' comparisons with A, S and P do not meet DBNull. Nothing is written back to the
                ' database.
                If tablaG.Rows(0).Item("TIPODESVIOS") Is System.DBNull.Value Then
                    tablaG.Rows(0).Item("TIPODESVIOS") = "E"
                End If

            End If

            'Concepto que generan nuestro grupo indexado
            comando = New SqlClient.SqlCommand("SELECT CODIGOCONCEPTO AS CONCEPTO FROM INDEXADOGRUPOCONCEPTO WHERE EMPRESA=@EMPRESA AND CODIGOGRUPO=@GRUPO", db)
            comando.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            comando.Parameters.Add("@GRUPO", SqlDbType.Int).Value = GrupoIndexado
            Dim data2 As New SqlClient.SqlDataAdapter(comando)
            Dim table2 As New DataTable
            data2.Fill(table2)


            ' Zero concepts for the group means there is no price source at all, so the export
            ' stops with a logged message.
            If table2.Rows.Count = 0 Then
                logErroresExportaLiqui += "El cliente no está indexado a ningún concepto de REE. No se exportará la liquidación en Excel" & vbCrLf
                Return Nothing
            End If


            ' conceptosIndexados keeps the group's concept codes and is replaced below by the
            ' trimmed list when an empty concept table is dropped.
            Dim conceptosIndexados(table2.Rows.Count - 1) As String
            For i As Integer = 0 To table2.Rows.Count - 1
                conceptosIndexados(i) = table2.Rows(i).Item("CONCEPTO")
            Next


            'Vamos a recoger los datos de la liquidación
            Dim isCierre As Boolean = False
            '''''''''''''''''''''''''''''''''''''''
            'Sacamos la fecha de desde y hasta
            '''''''''''''''''''''''''''''''''''''''
            Dim SerieLecturas As Integer = 12 'meses de la requilación. Nos lo llevamos del periodo. Mensual 12, Bim 6, Trim 4 , Cuatri 3, Semes 2
            ' SerieLecturas is the number of reading periods per year. ISNULL turns a null month
            ' count into 1, so a monthly client gives 12 / 1 = 12 and a bimonthly one gives 12 / 2
            ' = 6. It is used only to find the last period of the previous year. ExecuteScalar
            ' needs db to be open already, unlike the Fill calls above, which open and close a
            ' closed connection themselves.
            Dim comando3 As SqlClient.SqlCommand = New SqlClient.SqlCommand("select isnull(meses,1) as MesesPeriodo from periodos where empresa=@EMPRESA and tipo=@TIPOPERIODOCLIENTE", db)
            comando3.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            comando3.Parameters.Add("@TIPOPERIODOCLIENTE", SqlDbType.NVarChar).Value = table.Rows(0).Item("PERIODOFACTURACION").ToString
            Dim MesesPeriodo As Integer = 1
            MesesPeriodo = comando3.ExecuteScalar
            SerieLecturas = 12 / MesesPeriodo

            Dim comando2 As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT AÑOLECTURA, BIMLECTURA, CODABONADO, FECHALECTURA, FECHALECTURAANT FROM LECTURAS WHERE EMPRESA=@EMPRESA AND AÑOLECTURA=@AÑO AND BIMLECTURA=@MES AND CODABONADO=@CLIENTE ORDER BY AÑOLECTURA DESC, BIMLECTURA DESC", db)
            comando2.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            comando2.Parameters.Add("@CLIENTE", SqlDbType.Int).Value = Cliente
            ' The previous reading is the one for the period before the requested one. For Periodo
            ' 1 the year steps back and the period becomes SerieLecturas, for example 6 for
            ' bimonthly billing. Otherwise the same year and Periodo - 1 are used, so Periodo 4
            ' looks up period 3.
            comando2.Parameters.Add("@AÑO", SqlDbType.Int).Value = IIf(Periodo - 1 = 0, Año - 1, Año)
            comando2.Parameters.Add("@MES", SqlDbType.Int).Value = IIf(Periodo - 1 = 0, SerieLecturas, Periodo - 1)
            comando2.CommandTimeout = 0
            Dim data2fecha As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(comando2)
            Dim tablaLecturaAnterior As DataTable = New DataTable
            data2fecha.Fill(tablaLecturaAnterior)
            Dim Desdedate As Date
            ' Desdedate keeps the default Date value when there is not exactly one previous
            ' reading, and no message is logged for that case.
            If tablaLecturaAnterior.Rows.Count = 1 Then
                Desdedate = Date.Parse(tablaLecturaAnterior.Rows(0).Item("fechalectura"))
            End If



            Dim comando1 As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT AÑOLECTURA, BIMLECTURA, CODABONADO, FECHALECTURA, FECHALECTURAANT FROM LECTURAS WHERE EMPRESA=@EMPRESA AND AÑOLECTURA=@AÑO AND BIMLECTURA=@MES AND CODABONADO=@CLIENTE", db)
            comando1.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            comando1.Parameters.Add("@AÑO", SqlDbType.Int).Value = Año
            comando1.Parameters.Add("@MES", SqlDbType.Int).Value = Periodo
            comando1.Parameters.Add("@CLIENTE", SqlDbType.Int).Value = Cliente
            Dim data1 As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(comando1)
            Dim tabla1 As DataTable = New DataTable
            data1.Fill(tabla1)
            ' Exactly one reading is required for the requested period; none or a duplicate stops
            ' the export with a logged message.
            If tabla1.Rows.Count <> 1 Then
                logErroresExportaLiqui += "El cliente no tiene lecturas que facturar en ese periodo" & vbCrLf
                Return Nothing
            End If
            Desde = tabla1.Rows(0).Item("FechaLectura")
            Dim Hasta As Date = Date.Parse(tabla1.Rows(0).Item("FECHALECTURA"))

            ' Desde is overwritten with the unadjusted current reading date, so the value read two
            ' lines above is discarded. From here on Desde serves only the tariff cutoff test,
            ' while Hasta is adjusted below and bounds every query.
            Desde = Hasta

            ' Without a criteria row for the distributor, the range includes the previous reading
            ' date and excludes the current one. A row overrides each end with S (include) or any
            ' other first letter (exclude). An empty value makes Substring throw, which ends the
            ' build in the Catch.
            Dim FechaInicial As Boolean = True
            Dim FechaFinal As Boolean = False
            Dim comando4 As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT FECHAINICIAL, FECHAFINAL FROM DISTRIBUIDORASCRITERIOSFECHAS WHERE EMPRESA=@EMPRESA AND DISTRIBUIDORA=@DISTRI", db)
            comando4.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            comando4.Parameters.Add("@DISTRI", SqlDbType.Int).Value = Distribuidora
            Dim data4 As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(comando4)
            Dim tabla4 As DataTable = New DataTable
            data4.Fill(tabla4)
            If tabla4.Rows.Count = 1 Then
                If tabla4.Rows(0).Item("FECHAINICIAL").ToString.ToUpper.Substring(0, 1) = "S" Then
                    FechaInicial = True
                Else
                    FechaInicial = False
                End If
                If tabla4.Rows(0).Item("FECHAFINAL").ToString.ToUpper.Substring(0, 1) = "S" Then
                    FechaFinal = True
                Else
                    FechaFinal = False
                End If
            End If


            ' Example with readings on day 15 of two consecutive months and no criteria row:
            ' Desdedate stays on the earlier day 15 and Hasta moves back to day 14 of the later
            ' month. Consecutive periods therefore do not overlap. If FECHAINICIAL were not S,
            ' Desdedate would move to day 16.
            If FechaInicial = False Then Desdedate = Desdedate.AddDays(1)
            If FechaFinal = False Then Hasta = Hasta.AddDays(-1)

            ' Calendar defaults to 1 and tariff to -1 when the client row is not unique. Either
            ' value is concatenated as is into the later calendar, price and loss queries.
            Dim Calendario As Integer = 1
            Dim Tarifa As Integer = -1
            If table.Rows.Count = 1 Then
                If Not table.Rows(0).Item("Calendario") Is System.DBNull.Value Then
                    Calendario = table.Rows(0).Item("Calendario")
                End If
                ' Periods whose current reading falls on or before a fixed cutoff date use the
                ' client's current access tariff code. Later periods use TarifaPeajeAnterior, the
                ' code mapped from the client's history entry flagged as a tariff change. The
                ' cutoff is written as a string, so it is converted to a Date using the current
                ' culture.
                If Desde <= "31/05/2021" Then
                    If Not table.Rows(0).Item("Tarifa") Is System.DBNull.Value Then
                        Tarifa = table.Rows(0).Item("Tarifa")
                    End If
                Else
                    If Not table.Rows(0).Item("TarifaPeajeAnterior") Is System.DBNull.Value Then
                        Tarifa = table.Rows(0).Item("TarifaPeajeAnterior")
                    End If
                End If
            End If

            'cargamos los conceptos que contiene la liquidación
            Dim cuantos As Integer = table2.Rows.Count
            ' conceptos is a second copy of the concept codes, walked by the loop below and
            ' swapped for the trimmed list afterwards if a concept turns out empty.
            Dim conceptos(cuantos - 1) As String
            For i As Integer = 0 To table2.Rows.Count - 1
                conceptos(i) = table2.Rows(i).Item("CONCEPTO")
            Next

            Dim conceptosVacio() As String = Nothing

            ' One command object serves all the concept and calendar queries. Its parameters are
            ' added once and only CommandText changes, so every query text below may use @EMPRESA,
            ' @FECHAINICIO, @FECHAFIN, @CONCEPTO and, for closed settlements, @CIERRE. Parameters
            ' a query does not mention are simply sent along.
            Dim cmdConceptos As New SqlClient.SqlCommand
            cmdConceptos.Connection = db
            Dim dataConceptos As SqlClient.SqlDataAdapter


            cmdConceptos.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa

            ' The range parameters carry the adjusted Desdedate and Hasta, so the price, calendar,
            ' loss and consumption queries below all cover the same inclusive day range.
            cmdConceptos.Parameters.Add("@FECHAINICIO", SqlDbType.DateTime).Value = Desdedate
            cmdConceptos.Parameters.Add("@FECHAFIN", SqlDbType.DateTime).Value = Hasta
            cmdConceptos.Parameters.Add("@CONCEPTO", SqlDbType.NVarChar).Value = ""

            ' From here on an exception still returns this DataSet, holding whatever tables were
            ' finished before the failure.
            ds = New DataSet

            Dim tablaCostes As String = "CostesOMIEyREE"
            Dim tabla As String = ""
            Dim sqlConceptosOrigen As String = ""

            ' A non-empty CierreLiqui selects the historical price table and adds the @CIERRE
            ' filter to the concept queries. Otherwise the current price table is read with no
            ' closing filter.
            If CierreLiqui <> "" Then
                isCierre = True
                sqlConceptosOrigen = "PoolPreciosREEHistorico"
                cmdConceptos.Parameters.Add("@CIERRE", SqlDbType.NVarChar).Value = CierreLiqui
            Else
                isCierre = False
                sqlConceptosOrigen = "PoolPreciosREE"
            End If

            ' Each concept is registered in dt as not own and loaded into a table named after it,
            ' with the special cases below. It is then dropped again if that table came back
            ' empty.
            For i As Integer = 0 To conceptos.Count - 1

                Dim fila As DataRow = dt.NewRow
                fila("Concepto") = conceptos(i)
                fila("Propio") = "N"
                dt.Rows.Add(fila)

                ' Only when the group's deviation type is A is a concept containing DSV read from
                ' the screened deviation prices. The rows are filtered by the client's ModoDesvio,
                ' which is concatenated into the SQL. The fill target is the name already in
                ' tabla, which is this concept's code only when no earlier concept has set tabla.
                If tablaG.Rows(0).Item("TipoDesvios") = "A" AndAlso InStr(conceptos(i).ToUpper, "DSV") > 0 Then
                    'En cas de desviós reals carregarem el que hi haja al {PoolPreciosDesviosApantallados} de totes les hores del dia.

                    Dim sqlconceptos2 As String = ""

                    If tabla = "" Then
                        tabla = conceptos(i)
                    End If

                    ' The selected columns put Empresa, Cierre and Fecha before Hora1, so the
                    ' hourly values start at column 3 exactly as in the other concept tables,
                    ' which the CMF sum relies on.
                    sqlconceptos2 = "SELECT [Empresa],[Cierre],[Fecha], " & _
                                       "[Hora1],[Hora2],[Hora3],[Hora4],[Hora5], " & _
                                       "     [Hora6],[Hora7],[Hora8],[Hora9],[Hora10], " & _
                                       "     [Hora11],[Hora12],[Hora13],[Hora14],[Hora15]," & _
                                       "  [Hora16],[Hora17],[Hora18],[Hora19],[Hora20], " & _
                                       " [Hora21],[Hora22],[Hora23],[Hora24],[Hora25] " & _
                                       "         FROM poolpreciosdesviosapantallados" & _
                                       "         WHERE EMPRESA = @EMPRESA " & _
                                       "             AND FECHA >= @FECHAINICIO                                                                              AND FECHA <= @FECHAFIN                                                                              AND GRUPO= " & table.Rows(0).Item("ModoDesvio") & " " & " " & IIf(isCierre, " AND CIERRE=@CIERRE ", "") & _
                                       "       ORDER BY FECHA"

                    cmdConceptos.Connection = db
                    cmdConceptos.CommandText = sqlconceptos2
                    dataConceptos = New SqlClient.SqlDataAdapter(cmdConceptos)
                    dataConceptos.Fill(ds, tabla)
                Else
                    ' CMF prices are read from the rows stored under EMPRESA -1 instead of the
                    ' company's own code, into a table named CMF.
                    If conceptos(i) = "CMF" Then
                        ' Si es el coeficiente de peaje, carga el coeficiente indexado. 
                        Dim sqlconceptos2 As String = ""

                        tabla = "CMF"
                        sqlconceptos2 = "SELECT EMPRESA, CONCEPTO, FECHA, " & _
                                         "    HORA1, HORA2, HORA3, HORA4, HORA5, HORA6, HORA7, HORA8, HORA9, HORA10, " & _
                                         "    HORA11, HORA12, HORA13, HORA14, HORA15, HORA16, HORA17, HORA18, HORA19, HORA20, " & _
                                         "    HORA21, HORA22, HORA23, HORA24, HORA25 " & _
                                         "    FROM " & sqlConceptosOrigen & _
                                         "        WHERE EMPRESA =-1 " & _
                                         "        AND  CONCEPTO='CMF' " & _
                                         "     AND FECHA >= @FECHAINICIO                                                                              AND FECHA <= @FECHAFIN                                                                  " & _
                                         IIf(isCierre, " AND CIERRE=@CIERRE ", "") & _
                                         "       ORDER BY FECHA, CONCEPTO"

                        cmdConceptos.Connection = db
                        cmdConceptos.CommandText = sqlconceptos2
                        dataConceptos = New SqlClient.SqlDataAdapter(cmdConceptos)
                        dataConceptos.Fill(ds, tabla)
                    ElseIf conceptos(i) = "PC3" Then
                        If tabla = "" Then
                            tabla = conceptos(i)
                        End If

                        ' Builds PC3 hour by hour. The tariff calendar gives each hour's period,
                        ' and the company's capacity payment list for the tariff gives the Valor
                        ' for that period whose validity range contains the day. The calendar date
                        ' is rebuilt from DIA, MES and AÑO with style 103 (day/month/year) so it
                        ' can be compared with the range parameters.
                        If Pagosporcapacidad Then
                            'Si se cobra los PC en función de REE. Utiliza los Pagos por Capacidad de la liquidación de REE.
                            Dim sqlconceptos2 As String = "SELECT CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) AS FECHA, HORA1, HORA2, HORA3, HORA4, HORA5, HORA6, HORA7, HORA8, HORA9, HORA10, HORA11, HORA12, HORA13, HORA14, HORA15, HORA16, HORA17, HORA18, HORA19, HORA20, HORA21, HORA22, HORA23, HORA24, HORA25 FROM CALENDARIOHORAS " & _
                                               " WHERE EMPRESA=@EMPRESA " & _
                                               " AND CALENDARIO=" & Calendario & " " & _
                                               " AND TARIFA=" & Tarifa & "    " & _
                                               " and CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) >= @FECHAINICIO and CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) <= @FECHAFIN ORDER BY AÑO, MES, DIA"


                            cmdConceptos.CommandText = sqlconceptos2
                            dataConceptos = New SqlClient.SqlDataAdapter(cmdConceptos)
                            dataConceptos.Fill(ds, "Calendario2")

                            Dim sqlconceptosPC3 As String = "SELECT * FROM PoolPagosCapacidadTarifas " & _
                                           " WHERE EMPRESA=@EMPRESA " & _
                                           " AND TARIFA=" & Tarifa & " "

                            cmdConceptos.CommandText = sqlconceptosPC3
                            dataConceptos = New SqlClient.SqlDataAdapter(cmdConceptos)
                            dataConceptos.Fill(ds, "PagosPropios")

                            ' This PC3 has only Fecha and the 25 hours, so its hourly values start
                            ' at column 1. The CMF sum switches to that offset when it meets PC3
                            ' with Pagosporcapacidad set.
                            ds.Tables.Add("PC3")
                            ds.Tables("PC3").Columns.Add("Fecha", Type.GetType("System.DateTime"))
                            For ihoras As Integer = 1 To 25
                                ds.Tables("PC3").Columns.Add("Hora" & ihoras, Type.GetType("System.Double"))
                            Next
                            Dim hayPeriodosNoPuestos As Boolean = False
                            Dim DV As New DataView(ds.Tables("PagosPropios"))


                            For j As Integer = 0 To ds.Tables("Calendario2").Rows.Count - 1
                                Dim row As DataRow = ds.Tables("PC3").NewRow
                                row("Fecha") = ds.Tables("Calendario2").Rows(j).Item("Fecha")

                                ' Day length follows the clock change. A Sunday after day 24 is
                                ' the month's last Sunday, so in October it has 25 hours and in
                                ' March 23; every other day has 24. Only those hours are filled,
                                ' so Hora24 and Hora25 stay DBNull on a 23-hour day.
                                Dim horas As Integer = 24
                                If Date.Parse(ds.Tables("Calendario2").Rows(j).Item("Fecha")).Month = 10 AndAlso Date.Parse(ds.Tables("Calendario2").Rows(j).Item("Fecha")).DayOfWeek = DayOfWeek.Sunday Then
                                    If Date.Parse(ds.Tables("Calendario2").Rows(j).Item("Fecha")).Day > 24 Then
                                        horas = 25
                                    End If
                                ElseIf Date.Parse(ds.Tables("Calendario2").Rows(j).Item("Fecha")).Month = 3 AndAlso Date.Parse(ds.Tables("Calendario2").Rows(j).Item("Fecha")).DayOfWeek = DayOfWeek.Sunday Then
                                    If Date.Parse(ds.Tables("Calendario2").Rows(j).Item("Fecha")).Day > 24 Then
                                        horas = 23
                                    End If
                                End If
                                For i2 As Integer = 1 To horas
                                    ' The filter combines the hour's period with validity dates
                                    ' written as dd/MM/yyyy. With no match the hour is set to 0
                                    ' and the gap is reported once after the loop. With several
                                    ' matches, the first row in view order wins.
                                    DV.RowFilter = "Periodo=" & ds.Tables("Calendario2").Rows(j).Item("Hora" & i2) & " AND FECHADESDE <='" & Format(Date.Parse(ds.Tables("Calendario2").Rows(j).Item("Fecha")), "dd/MM/yyyy") & "' AND FECHAHASTA >='" & Format(Date.Parse(ds.Tables("Calendario2").Rows(j).Item("Fecha")), "dd/MM/yyyy") & "'"
                                    If DV.ToTable.Rows.Count = 0 Then
                                        hayPeriodosNoPuestos = True
                                        row("Hora" & i2) = 0
                                    Else
                                        row("Hora" & i2) = DV.Item(0).Item("Valor")
                                    End If
                                Next
                                ds.Tables("PC3").Rows.Add(row)
                            Next
                            ' The helper tables are removed so that later loops over ds.Tables,
                            ' which sum or price every table present, do not pick them up.
                            ds.Tables.Remove("PagosPropios")
                            ds.Tables.Remove("Calendario2")
                            If hayPeriodosNoPuestos Then
                                logErroresExportaLiqui += "Falta Algún Dato de Pagos Por Capacidad para alguno de los periodos de alguna tarifa"
                            End If


                        Else
                            'Si se cobran los Pago por capacidad de la carga de medidas..y la caja del colador del PC3. Usaremos los totales..
                            Dim sqlconceptos2 As String = ""
                            ' Without Pagosporcapacidad, the PC3 totals are read from the price
                            ' table like any other concept, with the code written into the SQL and
                            ' the table named PC3.
                            tabla = "PC3"
                            sqlconceptos2 = "SELECT EMPRESA, CONCEPTO, FECHA, " & _
                                             "    HORA1, HORA2, HORA3, HORA4, HORA5, HORA6, HORA7, HORA8, HORA9, HORA10, " & _
                                             "    HORA11, HORA12, HORA13, HORA14, HORA15, HORA16, HORA17, HORA18, HORA19, HORA20, " & _
                                             "    HORA21, HORA22, HORA23, HORA24, HORA25 " & _
                                             "    FROM " & sqlConceptosOrigen & _
                                             "        WHERE EMPRESA = @EMPRESA " & _
                                             "        AND  CONCEPTO='PC3' " & _
                                             "     AND FECHA >= @FECHAINICIO                                                                              AND FECHA <= @FECHAFIN                                                                  " & _
                                             IIf(isCierre, " AND CIERRE=@CIERRE ", "") & _
                                             "       ORDER BY FECHA, CONCEPTO"

                            cmdConceptos.Connection = db
                            cmdConceptos.CommandText = sqlconceptos2
                            dataConceptos = New SqlClient.SqlDataAdapter(cmdConceptos)
                            dataConceptos.Fill(ds, tabla)
                        End If
                    Else
                        'El resto de conceptos procedentes de REE.
                        Dim sqlconceptos2 As String = ""

                        ' All other concepts are read through the @CONCEPTO parameter into a table
                        ' named after the code, ordered by date.
                        tabla = conceptos(i)

                        sqlconceptos2 = "SELECT EMPRESA, CONCEPTO, FECHA, " & _
                                             "    HORA1, HORA2, HORA3, HORA4, HORA5, HORA6, HORA7, HORA8, HORA9, HORA10, " & _
                                             "    HORA11, HORA12, HORA13, HORA14, HORA15, HORA16, HORA17, HORA18, HORA19, HORA20, " & _
                                             "    HORA21, HORA22, HORA23, HORA24, HORA25 " & _
                                             "    FROM " & sqlConceptosOrigen & _
                                             "        WHERE EMPRESA = @EMPRESA " & _
                                             "        AND  CONCEPTO=@CONCEPTO " & _
                                             "     AND FECHA >= @FECHAINICIO                                                                              AND FECHA <= @FECHAFIN                                                                  " & _
                                             IIf(isCierre, " AND CIERRE=@CIERRE ", "") & _
                                             "       ORDER BY FECHA, CONCEPTO"

                        cmdConceptos.Parameters("@CONCEPTO").Value = conceptos(i)
                        cmdConceptos.Connection = db
                        cmdConceptos.CommandText = sqlconceptos2
                        dataConceptos = New SqlClient.SqlDataAdapter(cmdConceptos)
                        dataConceptos.Fill(ds, tabla)
                    End If
                End If

                ' When the concept's table came back empty it is removed, so it neither adds to
                ' CMF nor produces a cost table. Example: with concepts A, B and C and B empty,
                ' conceptosVacio becomes A, C.
                If ds.Tables(tabla).Rows.Count = 0 Then

                    ds.Tables.Remove(tabla)

                    ' conceptosVacio is rebuilt from the full conceptos array on each removal, one
                    ' element shorter, copying every name except the one just removed.
                    Dim conceptosnofec() As String = conceptos.Clone
                    conceptosVacio = conceptos.Clone
                    Array.Resize(conceptosVacio, conceptosVacio.Count - 1)

                    Dim position As Integer = 0
                    For Each item As String In conceptosnofec
                        If item <> tabla Then
                            conceptosVacio(position) = item
                            position += 1
                        End If
                    Next
                End If
            Next

            ' When a concept was dropped, both concept lists are replaced by the trimmed copy.
            If conceptosVacio IsNot Nothing Then
                conceptos = conceptosVacio
                conceptosIndexados = Nothing
                conceptosIndexados = conceptos
            End If


            ' maxI is the concept table with the most rows, the first one on a tie. Its Fecha
            ' column supplies the days for the own-concept tables and for CMF, so a concept
            ' missing some days does not shorten the result. If ds has no tables, maxI stays 0 and
            ' the next ds.Tables(maxI) throws into the Catch.
            Dim maxI As Integer = 0
            Dim max As Integer = 0

            For i As Integer = 0 To ds.Tables.Count - 1
                If ds.Tables(i).Rows.Count > max Then
                    max = ds.Tables(i).Rows.Count
                    maxI = i
                End If
            Next

            ' Own fixed-amount concepts: the group's prices per year, month and period, keeping
            ' only rows with a non-zero IMPORTETE, ordered by year, month and concept code.
            Dim comando5 As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT AÑO, MES, INDEXADOPRECIO.CODIGOCONCEPTO, INDEXADOPRECIO.PERIODO, INDEXADOCONCEPTO.TEXTO AS CONCEPTO, PORCENTAJETE, IMPORTETE FROM INDEXADOPRECIO LEFT JOIN INDEXADOCONCEPTO ON INDEXADOPRECIO.EMPRESA=INDEXADOCONCEPTO.EMPRESA AND INDEXADOPRECIO.CODIGOCONCEPTO=INDEXADOCONCEPTO.CODIGOCONCEPTO WHERE INDEXADOPRECIO.EMPRESA=@EMPRESA AND INDEXADOPRECIO.CODIGOGRUPO=@GRUPOINDEXADO AND (INDEXADOPRECIO.IMPORTETE IS NOT NULL AND INDEXADOPRECIO.IMPORTETE <> 0) ORDER BY AÑO,MES,INDEXADOCONCEPTO.CODIGOCONCEPTO", db)
            comando5.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            comando5.Parameters.Add("@GRUPOINDEXADO", SqlDbType.Int).Value = tablaG.Rows(0).Item("CODIGOGRUPO")
            Dim data5 As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(comando5)
            Dim table5 As DataTable = New DataTable
            data5.Fill(table5)
            Dim DVtable5 As DataView = New DataView(table5)

            ' table666 holds each distinct concept text once, and one table named after that text
            ' is built per entry. Two codes sharing a text are therefore looked up together.
            Dim table666 As DataTable = table5.DefaultView.ToTable(True, "Concepto")

            ' CalendarioCMF gives the tariff period of each hour and is read by row position i1,
            ' so its rows must line up day by day with the rows of ds.Tables(maxI).
            Dim sqlconceptos3 As String = "SELECT CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) AS FECHA, HORA1, HORA2, HORA3, HORA4, HORA5, HORA6, HORA7, HORA8, HORA9, HORA10, HORA11, HORA12, HORA13, HORA14, HORA15, HORA16, HORA17, HORA18, HORA19, HORA20, HORA21, HORA22, HORA23, HORA24, HORA25 FROM CALENDARIOHORAS " & _
                                          " WHERE EMPRESA=@EMPRESA " & _
                                          " AND CALENDARIO=" & Calendario & " " & _
                                          " AND TARIFA=" & Tarifa & " " & _
                                          " and CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) >= @FECHAINICIO and CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) <= @FECHAFIN ORDER BY AÑO, MES, DIA"

            cmdConceptos.CommandText = sqlconceptos3
            dataConceptos = New SqlClient.SqlDataAdapter(cmdConceptos)
            Dim CalendarioCMF As New DataTable
            dataConceptos.Fill(CalendarioCMF)

            ' Each own concept is registered in dt as S and gets the same Empresa, Concepto,
            ' Fecha, Hora1 to Hora25 layout as the loaded concepts, so its hourly values also
            ' start at column 3.
            For i2 As Integer = 0 To table666.Rows.Count - 1
                Dim row As DataRow = dt.NewRow
                row("Concepto") = table666.Rows(i2).Item("Concepto")
                row("Propio") = "S"
                dt.Rows.Add(row)

                ds.Tables.Add(table666.Rows(i2).Item("Concepto"))
                ds.Tables(table666.Rows(i2).Item("Concepto")).Columns.Add("Empresa", Type.GetType("System.Int16"))
                ds.Tables(table666.Rows(i2).Item("Concepto")).Columns.Add("Concepto", Type.GetType("System.String"))
                ds.Tables(table666.Rows(i2).Item("Concepto")).Columns.Add("Fecha", Type.GetType("System.DateTime"))
                For ihoras As Integer = 1 To 25
                    ds.Tables(table666.Rows(i2).Item("Concepto")).Columns.Add("Hora" & ihoras, Type.GetType("System.Double"))
                Next
                For i1 As Integer = 0 To ds.Tables(maxI).Rows.Count - 1
                    Dim row2 As DataRow

                    row2 = ds.Tables(table666.Rows(i2).Item("Concepto")).NewRow
                    row2.Item("Empresa") = CodigoEmpresa
                    row2.Item("Concepto") = table666.Rows(i2).Item("Concepto")
                    row2.Item("Fecha") = ds.Tables(maxI).Rows(i1).Item("Fecha")
                    Dim fechaDLI As Date = Date.Parse(ds.Tables(maxI).Rows(i1).Item("Fecha"))
                    Dim horas As Integer = 24
                    If fechaDLI.Month = 10 AndAlso fechaDLI.DayOfWeek = DayOfWeek.Sunday AndAlso fechaDLI.Day > 24 Then
                        horas = 25
                    ElseIf fechaDLI.Month = 3 AndAlso fechaDLI.DayOfWeek = DayOfWeek.Sunday AndAlso fechaDLI.Day > 24 Then
                        horas = 23
                    End If
                    ' All 25 hours are zeroed first, so hours beyond a 23- or 24-hour day hold 0
                    ' instead of DBNull.
                    For hora As Integer = 1 To 25
                        row2.Item("Hora" & hora) = 0
                    Next
                    For i3 As Integer = 1 To horas
                        Dim hayTo As Boolean
                        If i3 = 1 Then hayTo = False

                        ' Each hour takes the row matching the concept, year, month and either its
                        ' own period (P plus the period number) or TO, so TO covers every period.
                        ' Example: an hour in period 2 matches P2 or TO and takes ImporteTE from
                        ' the first of those rows in view order; with neither the hour stays 0.
                        Dim periodoHora As Integer = CalendarioCMF.Rows(i1).Item("Hora" & i3)
                        DVtable5.RowFilter = "CONCEPTO='" & table666.Rows(i2).Item("Concepto") & "' AND AÑO=" & fechaDLI.Year & " AND MES=" & fechaDLI.Month & " AND (PERIODO='TO' OR PERIODO='P" & periodoHora & "')"
                        If DVtable5.ToTable.Rows.Count > 0 Then
                            row2.Item("Hora" & i3) = DVtable5.ToTable.Rows(0).Item("ImporteTE")
                        Else
                            row2.Item("Hora" & i3) = 0
                        End If
                    Next
                    ds.Tables(table666.Rows(i2).Item("Concepto")).Rows.Add(row2)
                    row2 = Nothing
                Next
            Next

            ' CMF is the hour-by-hour sum of every table currently in ds. That includes the loaded
            ' concept tables, PC3 and the own fixed-amount tables, over the days of
            ' ds.Tables(maxI).
            ds.Tables.Add("CMF")
            ds.Tables("CMF").Columns.Add("Fecha", Type.GetType("System.DateTime"))

            For hora As Integer = 1 To 25
                ds.Tables("CMF").Columns.Add("Hora" & hora, Type.GetType("System.Double"))
            Next
            'Coeficiente de peaje anterior al indexado
            'Ver si tiene porcentaje. 
            For i1 As Integer = 0 To ds.Tables(maxI).Rows.Count - 1
                ' ra, ta and ha record the row, table and hour being summed. The Catch prints
                ' them, so they show the last position this loop reached.
                ra = i1

                Dim fila3 As DataRow = ds.Tables("CMF").NewRow
                fila3.Item("Fecha") = ds.Tables(maxI).Rows(i1).Item("Fecha")
                ' impo has 26 slots, but only the first 25 are copied, one per hour column.
                Dim impo(25) As Double
                For i3 As Integer = 0 To 24
                    impo(i3) = 0.0
                Next

                ' Every table in ds takes part, CMF itself included, which has no row yet for the
                ' day being built and so adds nothing.
                For i2 As Integer = 0 To ds.Tables.Count - 1
                    ta = i2
                    Dim dv As New DataView(ds.Tables(i2))
                    ' Rows are matched on the date's default string form, which the DataView
                    ' filter must read back as the same date.
                    dv.RowFilter = "Fecha='" & fila3.Item("Fecha") & "'"

                    If dv.ToTable.Rows.Count > 0 Then
                        ' Loaded and own-concept tables hold three columns (Empresa, Concepto or
                        ' Cierre, and Fecha) before Hora1, hence offset 3. The rebuilt PC3 has
                        ' only Fecha first, hence offset 1.
                        Dim col As Integer = 3

                        If ds.Tables(i2).TableName = "PC3" AndAlso Pagosporcapacidad Then
                            col = 1
                        End If

                        ' Only a 25-hour October day reads the 25th column. March change days are
                        ' summed over 24 hours, with a missing value counted as 0.
                        Dim hora As Integer = 24
                        If Date.Parse(fila3.Item("Fecha")).Month = 10 AndAlso Date.Parse(fila3.Item("Fecha")).DayOfWeek = DayOfWeek.Sunday Then
                            If Date.Parse(fila3.Item("Fecha")).Day > 24 Then
                                hora = 25
                            End If
                        End If
                        For i3 As Integer = 0 To hora - 1
                            ha = i3
                            If Not dv Is Nothing Then
                                If Not dv.ToTable.Rows(0)(col + i3) Is Nothing Then
                                    If dv.ToTable.Rows(0)(col + i3) Is System.DBNull.Value Then
                                        impo(i3) += 0.0
                                    Else
                                        ' Only the first row for the date in each table is used,
                                        ' so a duplicated date in a concept table is added once.
                                        impo(i3) += dv.ToTable.Rows(0)(col + i3)
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
                ' Column 0 of fila3 is Fecha, so hour index i3 lands in column i3 + 1, which is
                ' Hora(i3 + 1).
                For i3 As Integer = 0 To 24
                    fila3.Item(i3 + 1) = impo(i3)
                Next
                'cargamos la fila
                ds.Tables("CMF").Rows.Add(fila3)
            Next

            ' Own percentage concepts come from the same source, with PORCENTAJETE read under the
            ' alias IMPORTETE and only non-zero percentages kept, so the building code below has
            ' the same form as for amounts.
            Dim comando6 As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT AÑO, MES, INDEXADOPRECIO.CODIGOCONCEPTO, INDEXADOPRECIO.PERIODO, INDEXADOCONCEPTO.TEXTO AS CONCEPTO, PORCENTAJETE AS IMPORTETE FROM INDEXADOPRECIO LEFT JOIN INDEXADOCONCEPTO ON INDEXADOPRECIO.EMPRESA=INDEXADOCONCEPTO.EMPRESA AND INDEXADOPRECIO.CODIGOCONCEPTO=INDEXADOCONCEPTO.CODIGOCONCEPTO WHERE INDEXADOPRECIO.EMPRESA=@EMPRESA AND INDEXADOPRECIO.CODIGOGRUPO=@GRUPOINDEXADO AND (INDEXADOPRECIO.PORCENTAJETE IS NOT NULL AND INDEXADOPRECIO.PORCENTAJETE <> 0) ORDER BY AÑO,MES,INDEXADOCONCEPTO.CODIGOCONCEPTO", db)
            comando6.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            comando6.Parameters.Add("@GRUPOINDEXADO", SqlDbType.Int).Value = tablaG.Rows(0).Item("CODIGOGRUPO")
            Dim data6 As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(comando6)
            Dim table6 As DataTable = New DataTable
            data6.Fill(table6)
            Dim DVtable6 As DataView = New DataView(table6)

            ' table667 lists each percentage concept text once. When it is empty, CMF stays the
            ' plain sum and no CMF_SINPOR table exists.
            Dim table667 As DataTable = table6.DefaultView.ToTable(True, "Concepto")

            If table667.Rows.Count <> 0 Then
                ' The same tariff calendar is read again for the percentage tables and is also
                ' matched by row position with ds.Tables(maxI).
                Dim sqlconceptos5 As String = "SELECT CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) AS FECHA, HORA1, HORA2, HORA3, HORA4, HORA5, HORA6, HORA7, HORA8, HORA9, HORA10, HORA11, HORA12, HORA13, HORA14, HORA15, HORA16, HORA17, HORA18, HORA19, HORA20, HORA21, HORA22, HORA23, HORA24, HORA25 FROM CALENDARIOHORAS " & _
                                              " WHERE EMPRESA=@EMPRESA " & _
                                              " AND CALENDARIO=" & Calendario & " " & _
                                              " AND TARIFA=" & Tarifa & "    " & _
                                              " and CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) >= @FECHAINICIO and CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) <= @FECHAFIN ORDER BY AÑO, MES, DIA"

                cmdConceptos.CommandText = sqlconceptos5
                dataConceptos = New SqlClient.SqlDataAdapter(cmdConceptos)
                Dim CalendarioCMF1 As New DataTable
                dataConceptos.Fill(CalendarioCMF1)

                For i2 As Integer = 0 To table667.Rows.Count - 1
                    Dim row As DataRow = dt.NewRow
                    ' Percentage tables get a %_ prefix, which the cost loop detects to turn the
                    ' stored percentage into an amount instead of using it as a price.
                    row("Concepto") = "%_" & table667.Rows(i2).Item("Concepto")
                    row("Propio") = "S"
                    dt.Rows.Add(row)

                    ds.Tables.Add("%_" & table667.Rows(i2).Item("Concepto"))
                    ds.Tables("%_" & table667.Rows(i2).Item("Concepto")).Columns.Add("Empresa", Type.GetType("System.Int16"))
                    ds.Tables("%_" & table667.Rows(i2).Item("Concepto")).Columns.Add("Concepto", Type.GetType("System.String"))
                    ds.Tables("%_" & table667.Rows(i2).Item("Concepto")).Columns.Add("Fecha", Type.GetType("System.DateTime"))
                    For ihoras As Integer = 1 To 25
                        ds.Tables("%_" & table667.Rows(i2).Item("Concepto")).Columns.Add("Hora" & ihoras, Type.GetType("System.Double"))
                    Next
                    For i1 As Integer = 0 To ds.Tables(maxI).Rows.Count - 1
                        Dim row2 As DataRow

                        row2 = ds.Tables("%_" & table667.Rows(i2).Item("Concepto")).NewRow
                        row2.Item("Empresa") = CodigoEmpresa
                        row2.Item("Concepto") = "%_" & table667.Rows(i2).Item("Concepto")
                        row2.Item("Fecha") = ds.Tables(maxI).Rows(i1).Item("Fecha")
                        Dim fechaDLI As Date = Date.Parse(ds.Tables(maxI).Rows(i1).Item("Fecha"))
                        Dim horas As Integer = 24
                        If fechaDLI.Month = 10 AndAlso fechaDLI.DayOfWeek = DayOfWeek.Sunday AndAlso fechaDLI.Day > 24 Then
                            horas = 25
                        ElseIf fechaDLI.Month = 3 AndAlso fechaDLI.DayOfWeek = DayOfWeek.Sunday AndAlso fechaDLI.Day > 24 Then
                            horas = 23
                        End If
                        For hora As Integer = 1 To 25
                            row2.Item("Hora" & hora) = 0
                        Next
                        For i3 As Integer = 1 To horas
                            Dim periodoHora As Integer = CalendarioCMF1.Rows(i1).Item("Hora" & i3)
                            ' The value stored per hour is the percentage for the matching period
                            ' or TO, not an amount; no match leaves 0.
                            DVtable6.RowFilter = "CONCEPTO='" & table667.Rows(i2).Item("Concepto") & "' AND AÑO=" & fechaDLI.Year & " AND MES=" & fechaDLI.Month & " AND (PERIODO='TO' OR PERIODO='P" & periodoHora & "')"
                            If DVtable6.ToTable.Rows.Count = 0 Then
                                row2.Item("Hora" & i3) = 0
                            Else
                                row2.Item("Hora" & i3) = DVtable6.ToTable.Rows(0).Item("ImporteTE")
                            End If
                        Next
                        ds.Tables("%_" & table667.Rows(i2).Item("Concepto")).Rows.Add(row2)
                        row2 = Nothing
                    Next
                Next
                ' The plain sum is kept as CMF_SINPOR, so a new CMF including the percentages can
                ' take the old name that later steps read.
                ds.Tables("CMF").TableName = "CMF_SINPOR"
                Dim TablaResultados1 As Integer = -1
                For i2 As Integer = 0 To ds.Tables.Count - 1
                    If ds.Tables(i2).TableName = "CMF_SINPOR" Then
                        TablaResultados1 = i2
                        Exit For
                    End If
                Next
                ' The percentage tables were added after the old CMF and so sit after CMF_SINPOR.
                ' A later index means at least one of them exists to apply.
                If TablaResultados1 < ds.Tables.Count - 1 Then
                    ds.Tables.Add("CMF")
                    ds.Tables("CMF").Columns.Add("Fecha", Type.GetType("System.DateTime"))

                    For hora As Integer = 1 To 25
                        ds.Tables("CMF").Columns.Add("Hora" & hora, Type.GetType("System.Double"))
                    Next

                    For i1 As Integer = 0 To ds.Tables(maxI).Rows.Count - 1
                        Dim fila3 As DataRow = ds.Tables("CMF").NewRow
                        fila3.Item("Fecha") = ds.Tables(maxI).Rows(i1).Item("Fecha")
                        Dim impo(25) As Double
                        For i3 As Integer = 0 To 24
                            impo(i3) = 0.0
                        Next

                        ' The range runs from the first percentage table to the one before last,
                        ' which leaves out the new CMF just added at the end.
                        For i2 As Integer = TablaResultados1 + 1 To ds.Tables.Count - 2
                            Dim dv As New DataView(ds.Tables(i2))
                            dv.RowFilter = "Fecha='" & fila3.Item("Fecha") & "'"
                            If dv.ToTable.Rows.Count > 0 Then
                                Dim col As Integer = 3

                                Dim hora As Integer = 24
                                If Date.Parse(fila3.Item("Fecha")).Month = 10 AndAlso Date.Parse(fila3.Item("Fecha")).DayOfWeek = DayOfWeek.Sunday Then
                                    If Date.Parse(fila3.Item("Fecha")).Day > 24 Then
                                        hora = 25
                                    End If
                                End If
                                For i3 As Integer = 0 To hora - 1
                                    If Not dv Is Nothing AndAlso Not dv.ToTable.Rows(0)(col + i3) Is Nothing Then
                                        If dv.ToTable.Rows(0)(col + i3) Is System.DBNull.Value Then
                                            dv.ToTable.Rows(0)(col + i3) = 0
                                        End If
                                        ' Each percentage table adds the base price plus that
                                        ' percentage of it. Example: a base of 50 and one table at
                                        ' 10 give 50 + 50 × 10 / 100 = 55. A second table at 4
                                        ' would add another 52, giving 107, because the base is
                                        ' added once per table. The base is read from CMF_SINPOR
                                        ' by row position i1.
                                        impo(i3) += ds.Tables("CMF_SINPOR").Rows(i1).Item("Hora" & i3 + 1) + (ds.Tables("CMF_SINPOR").Rows(i1).Item("Hora" & i3 + 1) * dv.ToTable.Rows(0)(col + i3) / 100)
                                    End If
                                Next
                            End If
                        Next
                        For i3 As Integer = 0 To 24
                            fila3.Item(i3 + 1) = impo(i3)
                        Next
                        'cargamos la fila
                        ds.Tables("CMF").Rows.Add(fila3)
                    Next
                End If
            End If

            'Para las curvas de la empresa
            Dim sqlconceptos4 As String = "SELECT CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) AS FECHA, HORA1, HORA2, HORA3, HORA4, HORA5, HORA6, HORA7, HORA8, HORA9, HORA10, HORA11, HORA12, HORA13, HORA14, HORA15, HORA16, HORA17, HORA18, HORA19, HORA20, HORA21, HORA22, HORA23, HORA24, HORA25 FROM CALENDARIOHORAS " & _
                                          " WHERE EMPRESA=@EMPRESA " & _
                                          " AND CALENDARIO=" & Calendario & " " & _
                                          " AND TARIFA=" & Tarifa & "    " & _
                                          " and CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) >= @FECHAINICIO and CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) <= @FECHAFIN ORDER BY AÑO, MES, DIA"

            ' Calendario, the period of each hour for the tariff, stays in ds and is read by row
            ' position alongside CMF when the loss and ATR price tables are built.
            cmdConceptos.CommandText = sqlconceptos4
            dataConceptos = New SqlClient.SqlDataAdapter(cmdConceptos)

            dataConceptos.Fill(ds, "Calendario")
            ' CostesFinales is a copy of CMF's hourly prices and supplies the list of days for
            ' every cost table below.
            ds.Tables.Add("CostesFinales")

            ds.Tables("CostesFinales").Columns.Add("Fecha", Type.GetType("System.DateTime"))
            For hora As Integer = 1 To 25
                ds.Tables("CostesFinales").Columns.Add("Hora" & hora, Type.GetType("System.Double"))
            Next
            Dim DV_PagosT As New DataView(ds.Tables("PagosTarifa"))
            Dim DV_PagosM As New DataView(ds.Tables("PagosMedios"))

            ' From here on, tabla names CMF, the table whose days drive the loss, remuneration and
            ' ATR price tables.
            tabla = "CMF"

            For i1 As Integer = 0 To ds.Tables(tabla).Rows.Count - 1
                Dim row As DataRow = ds.Tables("CostesFinales").NewRow
                row.Item("Fecha") = ds.Tables(tabla).Rows(i1).Item("Fecha")
                Dim horas As Integer = 24
                If Date.Parse(row.Item("Fecha")).Month = 10 AndAlso Date.Parse(row.Item("Fecha")).DayOfWeek = DayOfWeek.Sunday AndAlso Date.Parse(row.Item("Fecha")).Day > 24 Then
                    horas = 25
                End If
                For i2 As Integer = 1 To horas
                    Dim impo As Double = 0.0


                    ' Null hours in CMF are replaced by 0 in CMF itself before the copy. Only 24
                    ' hours, or 25 on the October change day, are copied, so other hours stay
                    ' DBNull in CostesFinales.
                    If ds.Tables(tabla).Rows(i1).Item("Hora" & i2) Is System.DBNull.Value Then
                        ds.Tables(tabla).Rows(i1).Item("Hora" & i2) = 0
                    End If
                    impo = ds.Tables(tabla).Rows(i1).Item("Hora" & i2)

                    row.Item("Hora" & i2) = impo

                Next
                ds.Tables("CostesFinales").Rows.Add(row)
            Next

            ' ElevacionPerdidas makes the function build TotalElevacion, a loss percentage per
            ' hour, and the BC variants of consumption and programmed energy. The comparison with
            ' S is exact, without ToUpper.
            Dim ElevacionPerdidas As Boolean = False
            If tablaG.Rows(0).Item("elevadobarras") = "S" Then
                ElevacionPerdidas = True
            End If
            If ElevacionPerdidas Then
                Dim PerdidasEnFichero As Boolean = False
                ' A failing flag query is logged and treated as losses not imported from file.
                Try
                    Dim comm As New SqlClient.SqlCommand("SELECT ISNULL(PERDIDASIMPORTADASFICHERO,0) FROM EMPRESA WHERE CODIGOEMPRESA=@EMPRESA", db)
                    comm.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                    ' Unlike Fill, ExecuteScalar needs an open connection, so db is opened here if
                    ' needed and left open.
                    If db.State <> ConnectionState.Open Then db.Open()
                    If comm.ExecuteScalar = 1 Then
                        PerdidasEnFichero = True
                    Else
                        PerdidasEnFichero = False
                    End If
                Catch ex As Exception
                    logErroresExportaLiqui += ex.Message
                    PerdidasEnFichero = False
                End Try
                'Si llegan vía fichero
                Dim comm789 As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT * FROM EMPRESA  WHERE CODIGOEMPRESA=@EMPRESA", db)
                comm789.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                Dim asda As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(comm789)
                Dim dt05 As New DataTable
                asda.Fill(dt05)

                ' Imported losses come per territory, closing, tariff and day straight into
                ' TotalElevacion. The closing is sent as an empty string when CierreLiqui is
                ' Nothing.
                If PerdidasEnFichero Then

                    Dim db1 As SqlClient.SqlCommand = New SqlClient.SqlCommand("select isnull(u.subsistema,'PENINSULA') from abonados a left join poolup u on a.empresa=u.empresa and a.unidadprogramacion=u.codigo where a.empresa=@EMPRESA and a.codabonado=@CLIENTE ", db)
                    db1.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                    db1.Parameters.Add("@CLIENTE", SqlDbType.Int).Value = Cliente
                    If db.State <> ConnectionState.Open Then db.Open()
                    ' ISNULL yields PENINSULA for a client without a subsystem. ExecuteScalar
                    ' returns Nothing only when no client row exists; that case is logged and sent
                    ' as an empty territory.
                    Dim territorio As String = db1.ExecuteScalar


                    If territorio Is Nothing Then
                        logErroresExportaLiqui += " el cliente no tiene unidad de programacion " & vbCrLf
                    End If

                    ' The adjusted Desdedate and Hasta bound the days. The rows are later paired
                    ' with consumption rows by position.
                    Dim comm1 As String = "SELECT [Fecha],[Hora1],[Hora2],[Hora3],[Hora4],[Hora5],[Hora6]," & _
                "[Hora7],[Hora8],[Hora9],[Hora10],[Hora11],[Hora12],[Hora13],[Hora14],[Hora15],[Hora16],[Hora17]" & _
                ",[Hora18],[Hora19],[Hora20],[Hora21],[Hora22],[Hora23],[Hora24],[Hora25] FROM [PoolPerdidasRealesHistorico] WHERE EMPRESA=@EMPRESA AND TERRITORIO=@TERRITORIO AND CIERRE=@CIERRE AND TARIFA=" & Tarifa & " AND FECHA >=@DESDE AND FECHA <=@HASTA"

                    Dim comm345 As SqlClient.SqlCommand = New SqlClient.SqlCommand(comm1, db)
                    comm345.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                    comm345.Parameters.Add("@TERRITORIO", SqlDbType.NVarChar).Value = If(territorio, "")
                    comm345.Parameters.Add("@CIERRE", SqlDbType.NVarChar).Value = If(CierreLiqui, "")
                    comm345.Parameters.Add("@DESDE", SqlDbType.DateTime).Value = Desdedate
                    comm345.Parameters.Add("@HASTA", SqlDbType.DateTime).Value = Hasta
                    Dim data345 As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(comm345)
                    data345.Fill(ds, "TotalElevacion")
                Else

                    ' Otherwise the loss percentage is computed. Each hour's period gives a
                    ' central-bars value for the tariff, which is then scaled by the day's
                    ' estimated K factor.
                    Dim sqlconceptos6 As String = "SELECT * FROM BARRASDECENTRAL " & _
                          " WHERE EMPRESA=@EMPRESA " & _
                          " AND TARIFA=" & Tarifa & " "

                    cmdConceptos.CommandText = sqlconceptos6
                    dataConceptos = New SqlClient.SqlDataAdapter(cmdConceptos)
                    dataConceptos.Fill(ds, "BarrasCentral")
                    ds.Tables.Add("ElevacionBC")

                    ds.Tables("ElevacionBC").Columns.Add("Fecha", Type.GetType("System.DateTime"))

                    For hora As Integer = 1 To 25
                        ds.Tables("ElevacionBC").Columns.Add("Hora" & hora, Type.GetType("System.Double"))
                    Next

                    ' KEstimadas has at most one row used per day, with hour columns named Hora01
                    ' to Hora25.
                    Dim sqlconceptos7 As String = "SELECT * FROM POOLKESTIMADAS " & _
                            " WHERE EMPRESA=@EMPRESA " & _
                            " AND FECHA >=@FECHAINICIO " & _
                            " AND FECHA <=@FECHAFIN ORDER BY FECHA"

                    cmdConceptos.CommandText = sqlconceptos7
                    dataConceptos = New SqlClient.SqlDataAdapter(cmdConceptos)
                    dataConceptos.Fill(ds, "KEstimadas")
                    ds.Tables.Add("TotalElevacion")
                    ds.Tables("TotalElevacion").Columns.Add("Fecha", Type.GetType("System.DateTime"))

                    For hora As Integer = 1 To 25
                        ds.Tables("TotalElevacion").Columns.Add("Hora" & hora, Type.GetType("System.Double"))
                    Next

                    ' faltaPeriodoBC records whether any hour had no central-bars value for its
                    ' period. Those hours get 0, and a single message is logged after the loop.
                    Dim faltaPeriodoBC As Boolean = False
                    Dim DV_BC As New DataView(ds.Tables("BarrasCentral"))


                    For i1 As Integer = 0 To ds.Tables(tabla).Rows.Count - 1
                        Dim row As DataRow = ds.Tables("ElevacionBC").NewRow
                        row.Item("Fecha") = ds.Tables(tabla).Rows(i1).Item("Fecha")
                        Dim horas As Integer = 24
                        If Date.Parse(ds.Tables(tabla).Rows(i1).Item("Fecha")).Month = 10 AndAlso Date.Parse(ds.Tables(tabla).Rows(i1).Item("Fecha")).DayOfWeek = DayOfWeek.Sunday Then
                            If Date.Parse(ds.Tables(tabla).Rows(i1).Item("Fecha")).Day > 24 Then
                                horas = 25
                            End If
                        ElseIf Date.Parse(ds.Tables(tabla).Rows(i1).Item("Fecha")).Month = 3 AndAlso Date.Parse(ds.Tables(tabla).Rows(i1).Item("Fecha")).DayOfWeek = DayOfWeek.Sunday Then
                            If Date.Parse(ds.Tables(tabla).Rows(i1).Item("Fecha")).Day > 24 Then
                                horas = 23
                            End If
                        End If

                        For i2 As Integer = 1 To horas
                            ' The period comes from Calendario row i1, so Calendario needs a row
                            ' for every CMF day in the same order. Bars rows are filtered only by
                            ' tariff and period, with no date range, and the first match gives
                            ' Valor.
                            DV_BC.RowFilter = "Periodo=" & ds.Tables("Calendario").Rows(i1).Item("Hora" & i2)
                            If DV_BC.ToTable.Rows.Count = 0 Then
                                faltaPeriodoBC = True
                                row.Item("Hora" & i2) = 0
                            Else
                                row.Item("Hora" & i2) = DV_BC.Item(0).Item("Valor")
                            End If
                        Next
                        ds.Tables("ElevacionBC").Rows.Add(row)
                    Next
                    If faltaPeriodoBC Then
                        logErroresExportaLiqui += "Falta Algún Dato de Pagos Por Capacidad para alguno de los periodos de alguna tarifa" & vbCrLf
                    End If

                    'Necesitamos el DataSet de PoolPerdidas.....
                    Dim DV_KEstima As New DataView(ds.Tables("KEstimadas"))
                    Dim DV_BCElev As New DataView(ds.Tables("ElevacionBC"))

                    ' TotalElevacion gets one row per CMF day, and hours after 24 stay DBNull
                    ' except on the October change day.
                    For i1 As Integer = 0 To ds.Tables(tabla).Rows.Count - 1
                        Dim row As DataRow = ds.Tables("TotalElevacion").NewRow
                        row.Item("Fecha") = ds.Tables(tabla).Rows(i1).Item("Fecha")

                        DV_KEstima.RowFilter = "Fecha='" & row.Item("FEcha") & "'"
                        DV_BCElev.RowFilter = "Fecha='" & row.Item("FEcha") & "'"
                        Dim horas As Integer = 24
                        If Date.Parse(row.Item("Fecha")).Month = 10 AndAlso Date.Parse(row.Item("Fecha")).DayOfWeek = DayOfWeek.Sunday Then
                            If Date.Parse(row.Item("Fecha")).Day > 24 Then
                                horas = 25
                            End If
                        End If

                        For i2 As Integer = 1 To horas
                            ' imp defaults to 1, so a day without K estimates keeps the bars value
                            ' unchanged.
                            Dim imp As Double = 1.0
                            Dim valor As Double = 0.0
                            If DV_BCElev.ToTable.Rows.Count = 0 Then
                                valor = 0.0
                            Else
                                If DV_BCElev.ToTable.Rows(0).Item("Hora" & i2) Is System.DBNull.Value Then
                                    valor = 0.0
                                Else
                                    ' The filtered view only confirms that the day has a non-null
                                    ' bars value. The value itself comes from ElevacionBC by row
                                    ' position, which matches because both tables were filled in
                                    ' CMF order.
                                    valor = ds.Tables("ElevacionBC").Rows(i1).Item("Hora" & i2)
                                End If
                            End If
                            If DV_KEstima.ToTable.Rows.Count <> 0 Then
                                If DV_KEstima.ToTable.Rows(0).Item("Hora" & Format(i2, "00")) Is System.DBNull.Value Then
                                    imp = 1.0
                                Else
                                    imp = DV_KEstima.ToTable.Rows(0).Item("Hora" & Format(i2, "00"))
                                End If
                            End If

                            ' Example: a bars value of 5.2 with K 1.03 gives 5.356, stored as 5.4
                            ' after rounding to one decimal.
                            row.Item("Hora" & i2) = Math.Round(valor * imp, 1)
                        Next
                        ds.Tables("TotalElevacion").Rows.Add(row)
                    Next
                End If
            End If

            ' Remuneration option A builds both operator tables, S only the OS one and M only the
            ' OM one. The hourly value is the remuneration for the day's year and month.
            If tablaG.Rows(0).Item("RemuneracionesOperadores").ToString.ToUpper = "A" OrElse tablaG.Rows(0).Item("RemuneracionesOperadores").ToString.ToUpper = "S" Then

                ds.Tables.Add("RemuneracionOS")

                ds.Tables("RemuneracionOS").Columns.Add("Fecha", Type.GetType("System.DateTime"))

                For hora As Integer = 1 To 25
                    ds.Tables("RemuneracionOS").Columns.Add("Hora" & hora, Type.GetType("System.Double"))
                Next

                For i1 As Integer = 0 To ds.Tables(tabla).Rows.Count - 1
                    Dim row As DataRow = ds.Tables("RemuneracionOS").NewRow
                    row.Item("Fecha") = ds.Tables(tabla).Rows(i1).Item("Fecha")

                    Dim horas As Integer = 24
                    If Date.Parse(row.Item("Fecha")).Month = 10 AndAlso Date.Parse(row.Item("Fecha")).DayOfWeek = DayOfWeek.Sunday Then
                        If Date.Parse(row.Item("Fecha")).Day > 24 Then
                            horas = 25
                        End If
                    End If

                    For i2 As Integer = 1 To horas
                        ' The arguments depend only on the day's year and month, so every hour of
                        ' a day gets the same value.
                        row.Item("Hora" & i2) = DimeRemuneracionOperadores(Date.Parse(row.Item("Fecha")).Year, Date.Parse(row.Item("Fecha")).Month, "OS")
                    Next

                    ds.Tables("RemuneracionOS").Rows.Add(row)
                Next
            End If


            ' This comparison is exact, so only an upper-case A or M builds RemuneracionOM.
            If tablaG.Rows(0).Item("RemuneracionesOperadores") = "A" OrElse tablaG.Rows(0).Item("RemuneracionesOperadores") = "M" Then

                ds.Tables.Add("RemuneracionOM")
                ds.Tables("RemuneracionOM").Columns.Add("Fecha", Type.GetType("System.DateTime"))
                For hora As Integer = 1 To 25
                    ds.Tables("RemuneracionOM").Columns.Add("Hora" & hora, Type.GetType("System.Double"))
                Next
                For i1 As Integer = 0 To ds.Tables(tabla).Rows.Count - 1
                    Dim row As DataRow = ds.Tables("RemuneracionOM").NewRow
                    row.Item("Fecha") = ds.Tables(tabla).Rows(i1).Item("Fecha")
                    Dim horas As Integer = 24
                    If Date.Parse(row.Item("Fecha")).Month = 10 AndAlso Date.Parse(row.Item("Fecha")).DayOfWeek = DayOfWeek.Sunday Then
                        If Date.Parse(row.Item("Fecha")).Day > 24 Then
                            horas = 25
                        End If
                    End If
                    For i2 As Integer = 1 To horas
                        row.Item("Hora" & i2) = DimeRemuneracionOperadores(Date.Parse(row.Item("Fecha")).Year, Date.Parse(row.Item("Fecha")).Month, "OM")
                    Next
                    ds.Tables("RemuneracionOM").Rows.Add(row)
                Next
            End If

            Dim cadenaCurva As String = ""
            ' With CURVA set to S, consumption comes from the hourly measurement curve: CCH_FACT
            ' when the telemanagement code is 01, TCURVAS otherwise, with columns named Hora. With
            ' only PERFILADO set to S, the profiled invoice rows are used, with columns named
            ' ConsumoH. With neither flag no ConsumoPerfilado table exists, and the cost steps
            ' that read it end in the Catch.
            If Not tablaG.Rows(0).Item("CURVA") Is System.DBNull.Value AndAlso tablaG.Rows(0).Item("CURVA").ToString.ToUpper = "S" Then
                'Cargamos las curvas en el DS. Medidas
                Dim tablaCurvas As DataTable = Curvas(Desdedate, Hasta, Cliente, IIf(table.Rows(0).Item("Telegestionado").ToString = "01", "CCH_FACT", "TCURVAS"))
                tablaCurvas.TableName = "ConsumoPerfilado"
                ds.Tables.Add(tablaCurvas)

                cadenaCurva = "Hora"
            ElseIf Not tablaG.Rows(0).Item("PERFILADO") Is System.DBNull.Value AndAlso tablaG.Rows(0).Item("PERFILADO").ToString.ToUpper = "S" Then
                cadenaCurva = "ConsumoH"
                Dim comand As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT * FROM PERFILADOFACTURASINDIVIDUAL WHERE EMPRESA=@EMPRESA AND FACTURA=@FACTURA AND CLIENTE=@CLIENTE AND CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) >=@DESDE AND CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) <=@HASTA", db)
                comand.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                comand.Parameters.Add("@CLIENTE", SqlDbType.Int).Value = Cliente
                comand.Parameters.Add("@DESDE", SqlDbType.DateTime).Value = Desdedate
                comand.Parameters.Add("@HASTA", SqlDbType.DateTime).Value = Hasta
                ' Profile rows are found by an invoice key of the form LEC-client-Año-mes, built
                ' from the client code, the requested year and the value of mes.
                comand.Parameters.Add("@FACTURA", SqlDbType.NVarChar).Value = "LEC-" & Cliente & "-" & Año & "-" & mes
                Dim data33 As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(comand)
                data33.Fill(ds, "ConsumoPerfilado")
            End If

            ' cadenaEPorCurva names the consumption table used for costs. With losses it becomes
            ' ConsumoPerfiladoBC; otherwise it stays ConsumoPerfilado.
            Dim cadenaEPorCurva As String = "ConsumoPerfilado"
            If ElevacionPerdidas Then
                cadenaEPorCurva += "BC"
                ds.Tables.Add(cadenaEPorCurva)
                ds.Tables(cadenaEPorCurva).Columns.Add("Fecha", Type.GetType("System.DateTime"))
                For hora As Integer = 1 To 25
                    ds.Tables(cadenaEPorCurva).Columns.Add("Hora" & hora, Type.GetType("System.Double"))
                Next

                ' ConsumoPerfiladoBC gets one row per consumption row. Its date comes from Fecha
                ' for curves, or is rebuilt from Dia, Mes and Año for profiles. TotalElevacion is
                ' read at the same row position, so both must cover the same days in the same
                ' order.
                For i1 As Integer = 0 To ds.Tables("ConsumoPerfilado").Rows.Count - 1
                    Dim row As DataRow = ds.Tables(cadenaEPorCurva).NewRow
                    If Not tablaG.Rows(0).Item("CURVA") Is System.DBNull.Value AndAlso tablaG.Rows(0).Item("CURVA").ToString.ToUpper = "S" Then
                        row.Item("Fecha") = ds.Tables("ConsumoPerfilado").Rows(i1).Item("Fecha")
                    Else
                        row.Item("Fecha") = Date.Parse(ds.Tables("ConsumoPerfilado").Rows(i1).Item("Dia") & "/" & ds.Tables("ConsumoPerfilado").Rows(i1).Item("Mes") & "/" & ds.Tables("ConsumoPerfilado").Rows(i1).Item("Año"))
                    End If
                    Dim horas As Integer = 24
                    If Date.Parse(row.Item("Fecha")).Month = 10 AndAlso Date.Parse(row.Item("Fecha")).DayOfWeek = DayOfWeek.Sunday Then
                        If Date.Parse(row.Item("Fecha")).Day > 24 Then
                            horas = 25
                        End If
                    End If
                    For i2 As Integer = 1 To horas
                        If ds.Tables("TotalElevacion").Rows(i1).Item("Hora" & i2) Is System.DBNull.Value Then
                            ds.Tables("TotalElevacion").Rows(i1).Item("Hora" & i2) = 0
                        End If
                        If ds.Tables("ConsumoPerfilado").Rows(i1).Item(cadenaCurva & i2) Is System.DBNull.Value Then
                            ds.Tables("ConsumoPerfilado").Rows(i1).Item(cadenaCurva & i2) = 0
                        End If
                        ' Consumption is raised by the loss percentage. Example: 200 in an hour
                        ' with a loss of 5.4 gives 200 + 5.4 × 200 / 100 = 210.8.
                        row.Item("Hora" & i2) = ds.Tables("ConsumoPerfilado").Rows(i1).Item(cadenaCurva & i2) + ((ds.Tables("TotalElevacion").Rows(i1).Item("Hora" & i2) * ds.Tables("ConsumoPerfilado").Rows(i1).Item(cadenaCurva & i2)) / 100)
                    Next
                    ds.Tables(cadenaEPorCurva).Rows.Add(row)
                Next
            End If

            ' Deviation types A and S load the client's programmed energy for the range and derive
            ' DesvioCalculado from it; other types skip this block.
            If tablaG.Rows(0).Item("TIPODESVIOS") = "A" OrElse tablaG.Rows(0).Item("TIPODESVIOS") = "S" Then
                Dim sql7 As String = "SELECT * FROM ENERGIAPROGRAMADACLIENTE WHERE EMPRESA=@EMPRESA AND CLIENTE=@CLIENTE AND FECHA >=@DESDE AND FECHA <=@HASTA"

                Dim comand As SqlClient.SqlCommand = New SqlClient.SqlCommand(sql7, db)

                comand.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                comand.Parameters.Add("@CLIENTE", SqlDbType.Int).Value = Cliente
                comand.Parameters.Add("@DESDE", SqlDbType.DateTime).Value = Desdedate
                comand.Parameters.Add("@HASTA", SqlDbType.DateTime).Value = Hasta
                Dim data11 As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(comand)
                data11.Fill(ds, "EnergiaProgramada")
                Dim cadenaEnergiaProgramada As String = "EnergiaProgramada"
                ' EnergiaProgramadaBC uses the same row alignment as ConsumoPerfiladoBC: row i1 of
                ' programmed energy is paired with row i1 of TotalElevacion and of
                ' ConsumoPerfilado.
                If ElevacionPerdidas Then
                    cadenaEnergiaProgramada += "BC"
                    ds.Tables.Add(cadenaEnergiaProgramada)
                    ds.Tables(cadenaEnergiaProgramada).Columns.Add("Fecha", Type.GetType("System.DateTime"))
                    For hora As Integer = 1 To 25
                        ds.Tables(cadenaEnergiaProgramada).Columns.Add("Hora" & hora, Type.GetType("System.Double"))
                    Next

                    For i1 As Integer = 0 To ds.Tables("EnergiaProgramada").Rows.Count - 1
                        Dim row As DataRow = ds.Tables(cadenaEnergiaProgramada).NewRow
                        If Not tablaG.Rows(0).Item("CURVA") Is System.DBNull.Value AndAlso tablaG.Rows(0).Item("CURVA").ToString.ToUpper = "S" Then
                            row.Item("Fecha") = ds.Tables("EnergiaProgramada").Rows(i1).Item("Fecha")
                        Else
                            row.Item("Fecha") = Date.Parse(ds.Tables("EnergiaProgramada").Rows(i1).Item("Dia") & "/" & ds.Tables("EnergiaProgramada").Rows(i1).Item("Mes") & "/" & ds.Tables("EnergiaProgramada").Rows(i1).Item("Año"))
                        End If
                        Dim horas As Integer = 24
                        If Date.Parse(row.Item("Fecha")).Month = 10 AndAlso Date.Parse(row.Item("Fecha")).DayOfWeek = DayOfWeek.Sunday Then
                            If Date.Parse(row.Item("Fecha")).Day > 24 Then
                                horas = 25
                            End If
                        End If
                        For i2 As Integer = 1 To horas
                            If ds.Tables("TotalElevacion").Rows(i1).Item("Hora" & i2) Is System.DBNull.Value Then
                                ds.Tables("TotalElevacion").Rows(i1).Item("Hora" & i2) = 0
                            End If
                            If ds.Tables("EnergiaProgramada").Rows(i1).Item(cadenaCurva & i2) Is System.DBNull.Value Then
                                ds.Tables("EnergiaProgramada").Rows(i1).Item(cadenaCurva & i2) = 0
                            End If
                            ' The loss increment multiplies the loss percentage by the consumption
                            ' value of the same row. Example: programmed 120, consumption 200 and
                            ' loss 5.4 give 120 + 5.4 × 200 / 100 = 130.8.
                            row.Item("Hora" & i2) = ds.Tables("EnergiaProgramada").Rows(i1).Item(cadenaCurva & i2) + ((ds.Tables("TotalElevacion").Rows(i1).Item("Hora" & i2) * ds.Tables("ConsumoPerfilado").Rows(i1).Item(cadenaCurva & i2)) / 100)
                        Next
                        ds.Tables(cadenaEnergiaProgramada).Rows.Add(row)
                    Next
                End If
                ' DesvioCalculado holds the absolute gap between programmed energy and
                ' loss-elevated consumption for all 25 hours of every ConsumoPerfiladoBC day. It
                ' therefore depends on ElevacionPerdidas having built ConsumoPerfiladoBC.
                ds.Tables.Add("DesvioCalculado")

                ds.Tables("DesvioCalculado").Columns.Add("Fecha", Type.GetType("System.DateTime"))
                For hora As Integer = 1 To 25
                    ds.Tables("DesvioCalculado").Columns.Add("Hora" & hora, Type.GetType("System.Double"))
                Next
                Dim DV_Programada As New DataView(ds.Tables("EnergiaProgramada"))
                For i1 As Integer = 0 To ds.Tables("ConsumoPerfiladoBC").Rows.Count - 1
                    Dim row As DataRow = ds.Tables("DesvioCalculado").NewRow
                    row.Item("Fecha") = ds.Tables("ConsumoPerfiladoBC").Rows(i1).Item("Fecha")
                    ' The programmed row is matched on the date written as dd/MM/yyyy. A day
                    ' without programmed energy makes Rows(0) throw, which ends the build in the
                    ' Catch.
                    DV_Programada.RowFilter = "Fecha='" & Format(Date.Parse(row.Item("Fecha")), "dd/MM/yyyy") & "'"
                    For i2 As Integer = 1 To 25
                        If DV_Programada.ToTable.Rows(0).Item("Hora" & i2) Is System.DBNull.Value Then
                            DV_Programada.ToTable.Rows(0).Item("Hora" & i2) = 0
                        End If
                        If ds.Tables("ConsumoPerfiladoBC").Rows(i1).Item("Hora" & i2) Is System.DBNull.Value Then
                            ds.Tables("ConsumoPerfiladoBC").Rows(i1).Item("Hora" & i2) = 0
                        End If
                        ' Example: programmed 120 against elevated consumption 110.5 gives 9.5,
                        ' and 110.5 against 120 gives the same, because the sign is dropped.
                        row.Item("Hora" & i2) = Math.Abs(DV_Programada.ToTable.Rows(0).Item("Hora" & i2) - ds.Tables("ConsumoPerfiladoBC").Rows(i1).Item("Hora" & i2))
                    Next
                    ds.Tables("DesvioCalculado").Rows.Add(row)
                Next
            End If

            ' conceptoE is the index just before CMF, so the cost loop covers every table added
            ' before it. That means the concept tables, PC3, the own amount and percentage tables
            ' and, when percentages exist, CMF_SINPOR. With no CMF it is -1 and the loop does not
            ' run.
            Dim conceptoE As Integer = -1
            For i2 As Integer = 0 To ds.Tables.Count - 1
                If ds.Tables(i2).TableName = "CMF" Then
                    conceptoE = i2 - 1
                    Exit For
                End If
            Next

            Dim DVConcept As New DataView(dt)

            Dim tablEPorCurva = cadenaEPorCurva

            Dim tablaFuente As String = ""

            Dim Elevar As String

            ' For each priced table, a "Coste - name" table is built over CostesFinales' days as
            ' consumption times price divided by 1000.
            For tablaRes666 As Integer = 0 To conceptoE
                'Trataremos toda la información que tiene las tablas. 
                'Si es un concepto de los aplicados propiamente del excel vamos a la tabla de ConsumoPerfilado
                'Si es de REE mas componentes proceden del ConsumoPerfiladoBC
                Elevar = ds.Tables(tablaRes666).TableName
                DVConcept.RowFilter = "Concepto='" & Elevar & "'"
                ' A name found exactly once in dt takes its consumption source from the group
                ' settings. Own concepts (S) use the bars-elevated curve when ElevarBarrasMercado
                ' is S, and the others when ElevadoBarras is S; otherwise the plain curve is used.
                ' A name not found exactly once, such as CMF_SINPOR, falls back to
                ' ConsumoPerfiladoBC.
                If DVConcept.ToTable.Rows.Count = 1 Then
                    If DVConcept.ToTable.Rows(0).Item("Propio") = "S" Then
                        If tablaG.Rows(0).Item("ElevarBarrasMercado") = "S" Then
                            tablaFuente = "ConsumoPerfiladoBC"
                        Else
                            tablaFuente = "ConsumoPerfilado"
                        End If
                    Else
                        If tablaG.Rows(0).Item("ElevadoBarras") = "S" Then
                            tablaFuente = "ConsumoPerfiladoBC"
                        Else
                            tablaFuente = "ConsumoPerfilado"
                        End If
                    End If
                Else
                    tablaFuente = "ConsumoPerfiladoBC"
                End If
                'Creamos las tablas
                Dim elevar2 As String = Elevar
                ' The %_ prefix is stripped for the cost table name, so a percentage table and an
                ' amount table with the same concept text both map to "Coste - text".
                If Elevar.Substring(0, 2) = "%_" Then
                    elevar2 = Elevar.Substring(2)
                End If
                ' CMF_SINPOR is only the base for percentages and gets no cost table.
                If Elevar <> "CMF_SINPOR" Then
                    Dim Tabla_Res As String = "Coste - " & elevar2
                    ' ds.Tables returns Nothing for an unknown name, so a clash is resolved by
                    ' trying the suffixes _1 and then _2. Example: when "Coste - X" already exists
                    ' from the amount table, the percentage table's result becomes "Coste - X_1".
                    If ds.Tables(Tabla_Res) Is Nothing Then
                        ds.Tables.Add(Tabla_Res)
                    Else
                        If ds.Tables(Tabla_Res & "_1") Is Nothing Then
                            ds.Tables.Add(Tabla_Res & "_1")
                            Tabla_Res = Tabla_Res & "_1"
                        Else
                            If ds.Tables(Tabla_Res & "_2") Is Nothing Then
                                ds.Tables.Add(Tabla_Res & "_2")
                                Tabla_Res = Tabla_Res & "_2"
                            End If
                        End If
                    End If
                    ds.Tables(Tabla_Res).Columns.Add("Fecha", Type.GetType("System.DateTime"))
                    For hora As Integer = 1 To 25
                        ds.Tables(Tabla_Res).Columns.Add("Hora" & hora, Type.GetType("System.Double"))
                    Next
                    ' Percentage tables turn their percentage into an amount per hour using
                    ' CMF_SINPOR for the same day.
                    If Elevar.Substring(0, 2) = "%_" Then
                        Dim DV_E As DataView = Nothing
                        For i1 As Integer = 0 To ds.Tables("CostesFinales").Rows.Count - 1
                            ' This branch does not reassign cadenaEPorCurva, so it uses the
                            ' consumption table left by the previous iteration or by the code
                            ' above, and matches the column prefix to it.
                            If cadenaEPorCurva = "ConsumoPerfiladoBC" Then
                                cadenaCurva = "Hora"
                            ElseIf cadenaEPorCurva = "ConsumoPerfilado" Then
                                cadenaCurva = "ConsumoH"
                            End If
                            Dim row As DataRow = ds.Tables(Tabla_Res).NewRow
                            row.Item("Fecha") = ds.Tables("CostesFinales").Rows(i1).Item("Fecha")
                            Dim DV_CMF As DataView
                            DV_E = New DataView(ds.Tables("CMF_SINPOR"))
                            DV_CMF = New DataView(ds.Tables(ds.Tables(tablaRes666).TableName))
                            DV_CMF.RowFilter = "Fecha='" & ds.Tables("CostesFinales").Rows(i1).Item("Fecha") & "'"
                            DV_E.RowFilter = "Fecha='" & ds.Tables("CostesFinales").Rows(i1).Item("Fecha") & "'"
                            Dim horas As Integer = 24
                            If Date.Parse(row.Item("Fecha")).Month = 10 AndAlso Date.Parse(row.Item("Fecha")).DayOfWeek = DayOfWeek.Sunday Then
                                If Date.Parse(row.Item("Fecha")).Day > 24 Then
                                    horas = 25
                                End If
                            End If
                            For i2 As Integer = 1 To horas
                                Dim elev As Double = 0.0
                                If DV_CMF.ToTable.Rows.Count <> 0 Then
                                    ' Example: a base price of 50 in CMF_SINPOR and a percentage
                                    ' of 10 give elev = 10 × 50 / 100 = 5. With a consumption of
                                    ' 200 the hour costs 200 × 5 / 1000 = 1. A day without a
                                    ' CMF_SINPOR row makes Rows(0) throw into the Catch.
                                    elev = DV_CMF.ToTable.Rows(0).Item("hora" & i2) * DV_E.ToTable.Rows(0).Item("hora" & i2) / 100
                                End If
                                ' Consumption is read by row position i1, so its rows must line up
                                ' with CostesFinales; days beyond the end of the consumption table
                                ' cost 0.
                                If ds.Tables(cadenaEPorCurva).Rows.Count > i1 Then
                                    row.Item("Hora" & i2) = ds.Tables(cadenaEPorCurva).Rows(i1).Item(cadenaCurva & i2) * elev / 1000
                                Else
                                    row.Item("Hora" & i2) = 0
                                End If

                            Next
                            ds.Tables(Tabla_Res).Rows.Add(row)
                        Next
                    Else
                        Dim DV_E As DataView = Nothing
                        ' Deviation concepts charge the hourly gap in DesvioCalculado when the
                        ' deviation type is S or A. All other concepts use the source picked from
                        ' dt above.
                        If (Elevar.ToUpper.ToUpper.IndexOf("DSV") <> -1) AndAlso (tablaG.Rows(0).Item("TIPODESVIOS") = "S" OrElse tablaG.Rows(0).Item("TIPODESVIOS") = "A") Then
                            cadenaEPorCurva = "DesvioCalculado"
                        Else
                            cadenaEPorCurva = tablaFuente
                        End If
                        Dim EstaPorcentuado As Boolean = False
                        Dim Porcentuado As Double = 100.0
                        ' With deviation type P, the deviation cost is scaled by PORCENTAJEDESVIOS
                        ' / 100, and a null percentage counts as 100. Example: 50 gives a factor
                        ' of 0.5.
                        If Elevar.ToUpper.ToUpper.IndexOf("DSV") <> -1 AndAlso tablaG.Rows(0).Item("TIPODESVIOS").ToString.ToUpper = "P" Then
                            EstaPorcentuado = True
                            If tablaG.Rows(0).Item("PORCENTAJEDESVIOS") Is System.DBNull.Value Then
                                tablaG.Rows(0).Item("PORCENTAJEDESVIOS") = 100
                            End If
                            Porcentuado = tablaG.Rows(0).Item("PORCENTAJEDESVIOS") / 100
                        Else
                            EstaPorcentuado = False
                        End If
                        For i1 As Integer = 0 To ds.Tables("CostesFinales").Rows.Count - 1
                            If cadenaEPorCurva = "ConsumoPerfiladoBC" Then
                                cadenaCurva = "Hora"
                            ElseIf cadenaEPorCurva = "ConsumoPerfilado" Then
                                ' For the plain consumption table, the column prefix follows the
                                ' curve type: Hora for measured curves and ConsumoH for profiles.
                                ' For DesvioCalculado the prefix keeps its previous value.
                                If Not tablaG.Rows(0).Item("CURVA") Is System.DBNull.Value AndAlso tablaG.Rows(0).Item("CURVA").ToString.ToUpper = "S" Then
                                    cadenaCurva = "Hora"
                                Else
                                    cadenaCurva = "ConsumoH"
                                End If

                            End If
                            Dim row As DataRow = ds.Tables(Tabla_Res).NewRow
                            row.Item("Fecha") = ds.Tables("CostesFinales").Rows(i1).Item("Fecha")
                            DV_E = New DataView(ds.Tables(ds.Tables(tablaRes666).TableName))
                            DV_E.RowFilter = "Fecha='" & ds.Tables("CostesFinales").Rows(i1).Item("Fecha") & "'"
                            Dim horas As Integer = 24
                            If Date.Parse(row.Item("Fecha")).Month = 10 AndAlso Date.Parse(row.Item("Fecha")).DayOfWeek = DayOfWeek.Sunday Then
                                If Date.Parse(row.Item("Fecha")).Day > 24 Then
                                    horas = 25
                                End If
                            End If
                            For i2 As Integer = 1 To horas
                                Dim elev As Double = 0.0
                                If DV_E.ToTable.Rows.Count <> 0 Then
                                    If DV_E.ToTable.Rows(0).Item("hora" & i2) Is System.DBNull.Value Then
                                        elev = 0.0
                                    Else
                                        elev = DV_E.ToTable.Rows(0).Item("hora" & i2)
                                    End If
                                End If
                                If ds.Tables(cadenaEPorCurva).Rows.Count > i1 Then
                                    ' Example: consumption 200 and price 60 with no deviation
                                    ' factor give 200 × 1 × 60 / 1000 = 12. A deviation concept
                                    ' with PORCENTAJEDESVIOS 50 gives 6. Null prices count as 0.
                                    row.Item("Hora" & i2) = ds.Tables(cadenaEPorCurva).Rows(i1).Item(cadenaCurva & i2) * IIf(EstaPorcentuado, Porcentuado, 1) * elev / 1000
                                Else
                                    row.Item("Hora" & i2) = 0
                                End If
                            Next
                            ds.Tables(Tabla_Res).Rows.Add(row)
                        Next
                    End If
                End If

            Next

            ' The remuneration loops below change cadenaEPorCurva, and it is restored from
            ' tabOrigen once they finish.
            Dim tabOrigen As String = cadenaEPorCurva

            ' Operator remuneration costs follow the same A, S and M choice as the tables built
            ' earlier. The hourly remuneration is multiplied by programmed energy when
            ' OrigenConsumoRem is P, or by consumption otherwise. The BC variant is taken when
            ' ElevadoBarras is S.
            If tablaG.Rows(0).Item("RemuneracionesOperadores") = "A" OrElse tablaG.Rows(0).Item("RemuneracionesOperadores") = "M" Then

                ds.Tables.Add("Coste - Remuneracion OM")
                ds.Tables("Coste - Remuneracion OM").Columns.Add("Fecha", Type.GetType("System.DateTime"))
                For hora As Integer = 1 To 25
                    ds.Tables("Coste - Remuneracion OM").Columns.Add("Hora" & hora, Type.GetType("System.Double"))
                Next
                For i1 As Integer = 0 To ds.Tables("CostesFinales").Rows.Count - 1
                    Dim row As DataRow = ds.Tables("Coste - Remuneracion OM").NewRow
                    row.Item("Fecha") = ds.Tables("CostesFinales").Rows(i1).Item("Fecha")
                    Dim horas As Integer = 24
                    If Date.Parse(row.Item("Fecha")).Month = 10 AndAlso Date.Parse(row.Item("Fecha")).DayOfWeek = DayOfWeek.Sunday Then
                        If Date.Parse(row.Item("Fecha")).Day > 24 Then
                            horas = 25
                        End If
                    End If
                    For i2 As Integer = 1 To horas
                        If tablaG.Rows(0).Item("OrigenConsumoRem").ToString.ToUpper = "P" Then
                            If tablaG.Rows(0).Item("ElevadoBarras").ToString.ToUpper = "S" Then
                                cadenaEPorCurva = "EnergiaProgramadaBC"
                            Else
                                cadenaEPorCurva = "EnergiaProgramada"
                            End If
                        Else
                            If tablaG.Rows(0).Item("ElevadoBarras").ToString.ToUpper = "S" Then
                                cadenaEPorCurva = "ConsumoPerfiladoBC"
                            Else
                                cadenaEPorCurva = "ConsumoPerfilado"
                            End If
                        End If
                        ' When the chosen table is shorter than CostesFinales, the remaining days
                        ' cost 0. The column prefix is forced to Hora only for ConsumoPerfiladoBC;
                        ' other sources keep the prefix left by earlier steps.
                        If ds.Tables(cadenaEPorCurva).Rows.Count > i1 Then
                            If cadenaEPorCurva = "ConsumoPerfiladoBC" Then
                                cadenaCurva = "Hora"
                            End If
                            ' Example: a remuneration of 0.15 with a consumption of 200 gives 0.15
                            ' × 200 / 1000 = 0.03. RemuneracionOM is read at the same row
                            ' position, so it must line up with CostesFinales.
                            row.Item("Hora" & i2) = ds.Tables("RemuneracionOM").Rows(i1).Item("Hora" & i2) * ds.Tables(cadenaEPorCurva).Rows(i1).Item(cadenaCurva & i2) / 1000
                        Else
                            row.Item("Hora" & i2) = 0
                        End If
                    Next
                    ds.Tables("Coste - Remuneracion OM").Rows.Add(row)
                Next
            End If

            ' OS counterpart of the step above, with an exact comparison on A or S.
            If tablaG.Rows(0).Item("RemuneracionesOperadores") = "A" OrElse tablaG.Rows(0).Item("RemuneracionesOperadores") = "S" Then

                ds.Tables.Add("Coste - Remuneracion OS")

                ds.Tables("Coste - Remuneracion OS").Columns.Add("Fecha", Type.GetType("System.DateTime"))

                For hora As Integer = 1 To 25
                    ds.Tables("Coste - Remuneracion OS").Columns.Add("Hora" & hora, Type.GetType("System.Double"))
                Next
                For i1 As Integer = 0 To ds.Tables("CostesFinales").Rows.Count - 1
                    Dim row As DataRow = ds.Tables("Coste - Remuneracion OS").NewRow
                    row.Item("Fecha") = ds.Tables("CostesFinales").Rows(i1).Item("Fecha")
                    Dim horas As Integer = 24
                    If Date.Parse(row.Item("Fecha")).Month = 10 AndAlso Date.Parse(row.Item("Fecha")).DayOfWeek = DayOfWeek.Sunday Then
                        If Date.Parse(row.Item("Fecha")).Day > 24 Then
                            horas = 25
                        End If
                    End If
                    For i2 As Integer = 1 To horas
                        If tablaG.Rows(0).Item("OrigenConsumoRem").ToString.ToUpper = "P" Then
                            If tablaG.Rows(0).Item("ElevadoBarras").ToString.ToUpper = "S" Then
                                cadenaEPorCurva = "EnergiaProgramadaBC"
                            Else
                                cadenaEPorCurva = "EnergiaProgramada"
                            End If
                        Else
                            If tablaG.Rows(0).Item("ElevadoBarras").ToString.ToUpper = "S" Then
                                cadenaEPorCurva = "ConsumoPerfiladoBC"
                            Else
                                cadenaEPorCurva = "ConsumoPerfilado"
                            End If
                        End If
                        If ds.Tables(cadenaEPorCurva).Rows.Count > i1 Then
                            If cadenaEPorCurva = "ConsumoPerfiladoBC" Then
                                cadenaCurva = "Hora"
                            End If
                            row.Item("Hora" & i2) = ds.Tables("RemuneracionOS").Rows(i1).Item("Hora" & i2) * ds.Tables(cadenaEPorCurva).Rows(i1).Item(cadenaCurva & i2) / 1000
                        Else
                            row.Item("Hora" & i2) = 0
                        End If
                    Next
                    ds.Tables("Coste - Remuneracion OS").Rows.Add(row)
                Next
            End If

            cadenaEPorCurva = tabOrigen

            ' Liquidacion is the hourly total of every cost table, matched by date.
            ds.Tables.Add("Liquidacion")

            ds.Tables("Liquidacion").Columns.Add("Fecha", Type.GetType("System.DateTime"))
            For hora As Integer = 1 To 25
                ds.Tables("Liquidacion").Columns.Add("Hora" & hora, Type.GetType("System.Double"))
            Next
            ' table4444 is the first table whose name starts with "Coste - ". Cost tables and
            ' remuneration costs were added one after another, so the range from it to the last
            ' table covers them all. With no cost table it stays 0, and the sum runs over every
            ' table in ds.
            Dim table4444 As Integer = 0
            For i As Integer = 0 To ds.Tables.Count - 1
                If ds.Tables(i).TableName.Length > 8 AndAlso ds.Tables(i).TableName.Substring(0, 8) = "Coste - " Then
                    table4444 = i
                    Exit For
                End If
            Next
            ' The last index is Liquidacion itself, which has no row yet for the day being summed
            ' and so adds nothing.
            Dim table444445 As Integer = ds.Tables.Count - 1
            For i1 As Integer = 0 To ds.Tables("CostesFinales").Rows.Count - 1
                Dim row As DataRow = ds.Tables("Liquidacion").NewRow
                row.Item("Fecha") = ds.Tables("CostesFinales").Rows(i1).Item("Fecha")
                Dim horas As Integer = 24
                If Date.Parse(row.Item("Fecha")).Month = 10 AndAlso Date.Parse(row.Item("Fecha")).DayOfWeek = DayOfWeek.Sunday Then
                    If Date.Parse(row.Item("Fecha")).Day > 24 Then
                        horas = 25
                    End If
                End If
                For i2 As Integer = 1 To horas
                    row.Item("Hora" & i2) = 0
                    ' A table contributes only when it has exactly one row for the date written as
                    ' dd/MM/yyyy; no row or duplicate rows add nothing. The 25th hour is summed
                    ' only on the October change day.
                    For i3 As Integer = table4444 To table444445
                        Dim dv As New DataView(ds.Tables(i3))
                        dv.RowFilter = "Fecha='" & Format(Date.Parse(row.Item("Fecha")), "dd/MM/yyyy") & "'"
                        If dv.ToTable.Rows.Count = 1 Then
                            row.Item("Hora" & i2) += dv.ToTable.Rows(0).Item("Hora" & i2)
                        End If
                    Next
                Next
                ds.Tables("Liquidacion").Rows.Add(row)
            Next

            ' With AplicarIM set to S, PorcentajeIM repeats the group's percentage in each hour,
            ' and TasaMunicipalImporte applies it to Liquidacion. Example: 1.5 on an hourly total
            ' of 40 gives 1.5 × 40 / 100 = 0.6.
            If tablaG.Rows(0).Item("AplicarIM") = "S" Then

                ds.Tables.Add("PorcentajeIM")
                ds.Tables.Add("TasaMunicipalImporte")

                ds.Tables("PorcentajeIM").Columns.Add("Fecha", Type.GetType("System.DateTime"))
                ds.Tables("TasaMunicipalImporte").Columns.Add("Fecha", Type.GetType("System.DateTime"))

                For hora As Integer = 1 To 25
                    ds.Tables("PorcentajeIM").Columns.Add("Hora" & hora, Type.GetType("System.Double"))
                    ds.Tables("TasaMunicipalImporte").Columns.Add("Hora" & hora, Type.GetType("System.Double"))
                Next

                For i1 As Integer = 0 To ds.Tables("Liquidacion").Rows.Count - 1
                    Dim row As DataRow = ds.Tables("PorcentajeIM").NewRow
                    Dim row2 As DataRow = ds.Tables("TasaMunicipalImporte").NewRow
                    row.Item("Fecha") = ds.Tables("Liquidacion").Rows(i1).Item("Fecha")
                    row2.Item("Fecha") = ds.Tables("Liquidacion").Rows(i1).Item("Fecha")
                    Dim horas As Integer = 24
                    If Date.Parse(row.Item("Fecha")).Month = 10 AndAlso Date.Parse(row.Item("Fecha")).DayOfWeek = DayOfWeek.Sunday Then
                        If Date.Parse(row.Item("Fecha")).Day > 24 Then
                            horas = 25
                        End If
                    End If
                    For i2 As Integer = 1 To horas
                        row.Item("Hora" & i2) = 0
                        row.Item("Hora" & i2) += tablaG.Rows(0).Item("PorcentajeIM")
                        row2.Item("Hora" & i2) = 0
                        row2.Item("Hora" & i2) += tablaG.Rows(0).Item("PorcentajeIM") * ds.Tables("Liquidacion").Rows(i1).Item("Hora" & i2) / 100
                    Next
                    ds.Tables("PorcentajeIM").Rows.Add(row)
                    ds.Tables("TasaMunicipalImporte").Rows.Add(row2)

                Next

            End If

            ' ATR energy prices come from the tariff row for the year and month of Hasta, so a
            ' period spanning two months is priced entirely with the later month's row. The
            ' columns are Tarifa followed by ATR_P1 to ATR_P6. A missing row makes
            ' table4444Tarifasprecios(0) throw into the Catch.
            Dim comando4444 As SqlClient.SqlCommand = New SqlClient.SqlCommand("select textotarifa as Tarifa, p1precioenergia as ATR_P1, p2precioenergia as ATR_P2, p3precioenergia as ATR_P3, p4precioenergia as ATR_P4, p5precioenergia as ATR_P5, p6precioenergia as ATR_P6  from tarifaspeajesgeneral where empresa=@EMPRESA and año=" & Hasta.Year & " and mes=" & Hasta.Month & " and codigo=" & Tarifa, db)
            comando4444.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            Dim data4444 As New SqlClient.SqlDataAdapter(comando4444)
            Dim table4444Tarifasprecios As New DataTable
            data4444.Fill(table4444Tarifasprecios)

            ds.Tables.Add("PreciosATREnergia")
            ds.Tables("PreciosATREnergia").Columns.Add("Fecha", Type.GetType("System.DateTime"))

            For hora As Integer = 1 To 25
                ds.Tables("PreciosATREnergia").Columns.Add("Hora" & hora, Type.GetType("System.Double"))
            Next

            For i1 As Integer = 0 To ds.Tables(tabla).Rows.Count - 1
                Dim row As DataRow = ds.Tables("PreciosATREnergia").NewRow
                row.Item("Fecha") = ds.Tables(tabla).Rows(i1).Item("Fecha")
                Dim horas As Integer = 24
                If Date.Parse(ds.Tables(tabla).Rows(i1).Item("Fecha")).Month = 10 AndAlso Date.Parse(ds.Tables(tabla).Rows(i1).Item("Fecha")).DayOfWeek = DayOfWeek.Sunday Then
                    If Date.Parse(ds.Tables(tabla).Rows(i1).Item("Fecha")).Day > 24 Then
                        horas = 25
                    End If
                ElseIf Date.Parse(ds.Tables(tabla).Rows(i1).Item("Fecha")).Month = 3 AndAlso Date.Parse(ds.Tables(tabla).Rows(i1).Item("Fecha")).DayOfWeek = DayOfWeek.Sunday Then
                    If Date.Parse(ds.Tables(tabla).Rows(i1).Item("Fecha")).Day > 24 Then
                        horas = 23
                    End If
                End If
                For i2 As Integer = 1 To horas
                    ' The period number indexes the price row directly. Period 1 reads column 1,
                    ' ATR_P1, because column 0 is Tarifa, and period 3 reads ATR_P3. Calendario is
                    ' read by row position, aligned with CMF.
                    Dim TramoT As Integer = ds.Tables("Calendario").Rows(i1).Item("Hora" & i2)
                    row.Item("Hora" & i2) = table4444Tarifasprecios(0).Item(TramoT)
                Next
                ds.Tables("PreciosATREnergia").Rows.Add(row)
            Next

            ' cadenaEPorCurva is reused here as the name of the ATR energy cost table.
            cadenaEPorCurva = "CosteATREnergia"

            ds.Tables.Add(cadenaEPorCurva)

            ds.Tables(cadenaEPorCurva).Columns.Add("Fecha", Type.GetType("System.DateTime"))

            For hora As Integer = 1 To 25
                ds.Tables(cadenaEPorCurva).Columns.Add("Hora" & hora, Type.GetType("System.Double"))
            Next

            ' CosteATREnergia multiplies plain ConsumoPerfilado, not the BC version, by the ATR
            ' price at the same row position, with no division by 1000. Example: 200 × 0.03 = 6.
            For i1 As Integer = 0 To ds.Tables("ConsumoPerfilado").Rows.Count - 1
                Dim row As DataRow = ds.Tables(cadenaEPorCurva).NewRow

                If Not tablaG.Rows(0).Item("CURVA") Is System.DBNull.Value AndAlso tablaG.Rows(0).Item("CURVA").ToString.ToUpper = "S" Then
                    row.Item("Fecha") = ds.Tables("ConsumoPerfilado").Rows(i1).Item("Fecha")
                Else
                    row.Item("Fecha") = Date.Parse(ds.Tables("ConsumoPerfilado").Rows(i1).Item("Dia") & "/" & ds.Tables("ConsumoPerfilado").Rows(i1).Item("Mes") & "/" & ds.Tables("ConsumoPerfilado").Rows(i1).Item("Año"))
                End If
                Dim horas As Integer = 24
                If Date.Parse(row.Item("Fecha")).Month = 10 AndAlso Date.Parse(row.Item("Fecha")).DayOfWeek = DayOfWeek.Sunday Then
                    If Date.Parse(row.Item("Fecha")).Day > 24 Then
                        horas = 25
                    End If
                End If
                For i2 As Integer = 1 To horas
                    ' cadenaCurva may still hold another source's prefix here, so when the column
                    ' is missing the prefix switches between ConsumoH and Hora. Once switched, it
                    ' stays for the remaining hours.
                    If ds.Tables("ConsumoPerfilado").Columns.Contains(cadenaCurva & i2) = False Then
                        If cadenaCurva = "ConsumoH" Then
                            cadenaCurva = "Hora"
                        ElseIf cadenaCurva = "Hora" Then
                            cadenaCurva = "ConsumoH"
                        End If
                    End If
                    If ds.Tables("ConsumoPerfilado").Rows(i1).Item(cadenaCurva & i2) Is System.DBNull.Value Then
                        ds.Tables("ConsumoPerfilado").Rows(i1).Item(cadenaCurva & i2) = 0
                    End If
                    row.Item("Hora" & i2) = ds.Tables("ConsumoPerfilado").Rows(i1).Item(cadenaCurva & i2) * ds.Tables("PreciosATREnergia").Rows(i1).Item("Hora" & i2)
                Next
                ds.Tables(cadenaEPorCurva).Rows.Add(row)
            Next



        Catch ex As Exception
            ' The message includes ra, ta and ha, the last row, table and hour positions reached
            ' in the CMF sum.
            logErroresExportaLiqui += "Error exportando la liquidación automáticamente: " & ra & ", " & ta & ", " & ha & " " & ex.Message & vbCrLf

        End Try

        ' ds is Nothing only when the failure happened before the DataSet was created; otherwise
        ' the partly or fully built DataSet is returned.
        Return ds

    End Function

    ''' <summary>
    ''' Module-level loop positions written by the CMF sum and read by the error message; they keep
    ''' their values between calls.
    ''' </summary>
    Dim ra, ta, ha As Integer

    ''' <summary>
    ''' Returns one row per day, with Hora1 to Hora25 and an integer Total, from the hourly
    ''' measurements of client Cliente in TablaOrigen, read through dbTM. Errors are logged, and the
    ''' function returns whatever was built: Nothing if the failure came before the table was
    ''' created.
    ''' </summary>
    Function Curvas(desde As Date, Hasta As Date, Cliente As String, TablaOrigen As String) As DataTable
        'TCURVAS y CCH_FACT
        Curvas = Nothing
        Try
            Dim IN_TM As String = ""

            ' Records whose TELEMEDIDA is XML are left out of the curve.
            IN_TM = " AND TELEMEDIDA <> 'XML' "


            ' Takes the highest ACTIVAEINC for each timestamp and Epoca, divided by 1000 for
            ' CCH_FACT and rounded to three decimals. FECHA comes back as dd/MM/yyyy text and HORA
            ' as the first two characters of the time. The window runs from 01:00 of desde to
            ' 00:00 after Hasta, with the limits written into the SQL as dd/MM/yyyy text.
            Dim comando3 As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT CONVERT(NVARCHAR(10),FECHAMED,103) AS FECHA, Epoca, CONVERT(NVARCHAR(2),FECHAMED,108) AS HORA, ROUND(MAX(ACTIVAEINC)/" & IIf(TablaOrigen.ToUpper = "CCH_FACT", "1000", "1") & ",3) AS CONSUMO " & _
                                                             "FROM " & TablaOrigen & " " & _
                                                             "WHERE EMPRESA=@EMPRESA" & IN_TM & " AND CLIENTE=@CLIENTE AND FECHAMED >= '" & Format(desde, "dd/MM/yyyy") & " 01:00' " & _
                                                             "AND FECHAMED <='" & Format(Hasta.AddDays(1), "dd/MM/yyyy") & " 00:00'  GROUP BY FECHAMED, Epoca ORDER BY FECHAMED, Epoca Desc", dbTM)
            comando3.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            comando3.Parameters.Add("@CLIENTE", SqlDbType.NVarChar).Value = If(Cliente, "")
            Dim table3 As DataTable = New DataTable
            Dim data3 As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(comando3)
            data3.Fill(table3)

            Curvas = New DataTable

            Curvas.Columns.Add("Fecha", Type.GetType("System.DateTime"))

            For i As Integer = 1 To 25
                Curvas.Columns.Add("Hora" & i, Type.GetType("System.Double"))

            Next

            ' A fixed early sentinel date, so that the first record with an hour above 0 starts a
            ' row.
            Dim DesdeDate As Date = "01/01/1900"
            Dim row As DataRow = Nothing
            Dim horaRes As Integer
            For i As Integer = 0 To table3.Rows.Count - 1
                ' A new day row starts only on a date change with an hour above 0, so the 00:00
                ' record dated the next day is added to the current row. The finished row is added
                ' to Curvas before the new one replaces it, and every hour starts at 0.
                If DesdeDate <> table3.Rows(i).Item("Fecha") AndAlso Integer.Parse(table3.Rows(i).Item("Hora")) > 0 Then

                    DesdeDate = table3.Rows(i).Item("Fecha")
                    If Not row Is Nothing Then
                        Curvas.Rows.Add(row)
                    End If
                    row = Nothing
                    row = Curvas.NewRow
                    For i2 As Integer = 1 To 25
                        row.Item("Hora" & i2) = 0
                    Next
                    row.Item("Fecha") = table3.Rows(i).Item("Fecha")

                End If

                ' Records met before any row exists, such as a leading 00:00 record, are skipped.
                If Not row Is Nothing Then

                    ' Hour 0 belongs to the last hour of the previous day: Hora24, or Hora25 when
                    ' that previous day is the last Sunday of October. Example: the 00:00 record
                    ' dated the 2nd goes into Hora24 of the 1st.
                    If table3.Rows(i).Item("Hora") = 0 Then
                        horaRes = CInt(24 + IIf(Date.Parse(table3.Rows(i).Item("Fecha")).AddDays(-1).Month = 10 AndAlso Date.Parse(table3.Rows(i).Item("Fecha")).AddDays(-1).DayOfWeek = DayOfWeek.Sunday AndAlso Date.Parse(table3.Rows(i).Item("Fecha")).AddDays(-1).Day > 24, 1, 0))
                    Else
                        If Date.Parse(table3.Rows(i).Item("Fecha")).Month = 10 AndAlso Date.Parse(table3.Rows(i).Item("Fecha")).DayOfWeek = DayOfWeek.Sunday AndAlso Date.Parse(table3.Rows(i).Item("Fecha")).Day > 24 Then
                            ' On the October change day, the repeated clock hour is split by
                            ' Epoca. hour + 1 - Epoca keeps the hour number when Epoca is 1 and
                            ' moves it up one slot when Epoca is 0. Example: clock hour 2 fills
                            ' Hora2 with Epoca 1 and Hora3 with Epoca 0, and clock hour 23 with
                            ' Epoca 0 lands in Hora24.
                            horaRes = Integer.Parse(table3.Rows(i).Item("Hora")) + 1 - Integer.Parse(table3.Rows(i).Item("Epoca"))
                        ElseIf Date.Parse(table3.Rows(i).Item("Fecha")).Month = 3 AndAlso Date.Parse(table3.Rows(i).Item("Fecha")).DayOfWeek = DayOfWeek.Sunday AndAlso Date.Parse(table3.Rows(i).Item("Fecha")).Day > 24 Then
                            ' On the March change day, clock hours above 1 move down one slot, so
                            ' clock hour 3 fills Hora2 and clock hour 1 stays in Hora1.
                            horaRes = Integer.Parse(table3.Rows(i).Item("Hora"))
                            If horaRes > 1 Then horaRes = horaRes - 1
                        Else
                            horaRes = Integer.Parse(table3.Rows(i).Item("Hora"))
                        End If
                    End If
                    ' Consumption is added rather than assigned, so two records that map to the
                    ' same slot are summed.
                    row.Item("Hora" & horaRes) += table3.Rows(i).Item("Consumo")
                End If
            Next
            ' The last day is added after the loop, because rows are only flushed when the next
            ' day starts.
            If Not row Is Nothing Then
                Curvas.Rows.Add(row)
            End If
            ' Total is Int64, so each hour is added into a Long and the running sum is rounded to
            ' a whole number at every step. Example: hours of 0.4 and 0.4 give 0 and then 0, and
            ' 0.6 and 0.6 give 1 and then 2.
            Curvas.Columns.Add("Total", Type.GetType("System.Int64"))
            For i As Integer = 0 To Curvas.Rows.Count - 1
                Dim total As Long = 0
                For i1 As Integer = 1 To 25
                    total += Curvas.Rows(i).Item(i1)
                Next
                Curvas.Rows(i).Item("Total") = total
            Next

        Catch ex As Exception
            ' The error is appended to the shared log, and Curvas keeps whatever state it had
            ' reached.
            logErroresExportaLiqui += "Error cargando curvas: " & ex.Message & vbCrLf
        End Try

    End Function

End Module
