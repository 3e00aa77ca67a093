''' <summary>
''' Computes the indexed invoice amount for one customer, liquidation year and period by reading
''' group settings, meter readings, hourly prices, calendars, loss coefficients, operator
''' remunerations and consumption from SQL Server tables. CargarDatos builds a chain of DataTables
''' in a fixed order, each holding one row per day and 25 hour columns: summed hourly prices (CMF),
''' optional capacity payments, optional elevation, remunerations, consumption, per-concept costs
''' and a summed Liquidacion table. The total of Liquidacion over every day and hour lands in
''' Importe, which ImporteCalculado exposes, so callers construct the object, call CargarDatos and
''' only then read the property. Curvas turns telemetered readings into the same day-by-hour shape
''' for groups that use a curve, while calculaCostePorConcepto and CalculaLiquidacion build cost
''' tables over the class-level ds.
''' </summary>
Public Class clsCalculaIndexadoRentabilidad
    ''' <summary>
    ''' The customer code, liquidation year, period and invoice number are set by the constructor
    ''' and feed every query in CargarDatos. Being Friend, they can be changed by other code in the
    ''' assembly before CargarDatos runs. Periodo also picks the previous reading, with period 1
    ''' wrapping back to the prior year.
    ''' </summary>
    Friend Cliente As Integer
    Friend Año As Integer
    Friend Periodo As Integer
    Friend NumFactura As String
    ''' <summary>
    ''' Result of the last CargarDatos run. It is reset to 0 only just before the final summation,
    ''' so an early exit (no reading, failed profiling) or an exception raised before that point
    ''' leaves whatever value it held before.
    ''' </summary>
    Private Importe As Double

    ''' <summary>
    ''' These three values are written into the error log line when CargarDatos catches an
    ''' exception.
    ''' </summary>
    Dim ra As Integer
    Dim ta As Integer
    Dim ha As Integer

    ''' <summary>
    ''' Class-level data set used by calculaCostePorConcepto and CalculaLiquidacion, which expect
    ''' tables named CostesFinales, ConsumoPerfiladoBC, RemuneracionOM and RemuneracionOS to exist
    ''' in it. CargarDatos declares its own local ds of the same name, so the tables it builds go
    ''' there and not into this field.
    ''' </summary>
    Dim ds As DataSet

    ''' <summary>
    ''' Only stores the keys; no database work happens until CargarDatos is called.
    ''' </summary>
    Public Sub New(ByVal CodCliente As Integer, ByVal AñoLiqui As Integer, ByVal PeriodoLiqui As Integer, ByVal NumeroFactura As String)
        Cliente = CodCliente
        Año = AñoLiqui
        Periodo = PeriodoLiqui
        NumFactura = NumeroFactura
    End Sub

    ''' <summary>
    ''' Read-only view of Importe; it is meaningful only after CargarDatos has run to its end.
    ''' </summary>
    Public ReadOnly Property ImporteCalculado() As Double
        Get
            Return Importe
        End Get
    End Property

    ''' <summary>
    ''' Runs the whole calculation as one sequence of queries and in-memory table builds, where
    ''' later steps look tables up by name and by row position, so their order matters. Two
    ''' conditions stop it early with a message box: the period has no single reading, or
    ''' consumption profiling returns Nothing. Any exception is caught at the bottom and appended to
    ''' the error log text instead of being raised, so callers cannot tell failure from success by
    ''' exceptions alone.
    ''' </summary>
    Public Sub CargarDatos()
        ' Local data set that shadows the class field. Every table built below lives here and is
        ' dropped when the method returns; only Importe carries the outcome out.
        Dim ds As DataSet
        Try
            ds = Nothing

            Dim Sql As String
            Dim CmdGrupo As SqlClient.SqlCommand
            Dim DaGrupo As SqlClient.SqlDataAdapter
            Dim DtGrupo As DataTable

            ' Reads the customer's index group and distributor by joining the customer with the
            ' tariff groups on company, tariff and group. Values are used only when exactly one
            ' row comes back.
            Sql = "SELECT G.INDEXADOGRUPO, EMPPEAJE AS DISTRIBUIDORA FROM ABONADOS A INNER JOIN TARIFASMLGRUPOS G ON A.EMPRESA=g.EMPRESA AND A.TARIFACUALIFICADO=G.TARIFAML AND A.GRUPOML=G.GRUPOTARIFA WHERE A.EMPRESA=@EMPRESA AND A.CODABONADO=@CLIENTE"
            CmdGrupo = New SqlClient.SqlCommand(Sql, db)
            CmdGrupo.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            CmdGrupo.Parameters.Add("@CLIENTE", SqlDbType.Int).Value = Cliente
            DaGrupo = New SqlClient.SqlDataAdapter(CmdGrupo)
            DtGrupo = New DataTable
            DaGrupo.Fill(DtGrupo)
            ' Stays -1 when the customer row is missing, duplicated or has a null group. The
            ' settings and concept lookups below then query with -1 as the group code, and when
            ' those find nothing the method falls into its default branches.
            Dim Grupo As Integer = -1
            If DtGrupo.Rows.Count = 1 Then
                If Not IsDBNull(DtGrupo.Rows(0).Item("INDEXADOGRUPO")) Then
                    Grupo = DtGrupo.Rows(0).Item("INDEXADOGRUPO")
                End If
            End If
            ' Same rule as Grupo; the distributor code is used only to look up the date inclusion
            ' criteria further down.
            Dim Distribuidora As Integer = -1
            If DtGrupo.Rows.Count = 1 Then
                If Not IsDBNull(DtGrupo.Rows(0).Item("DISTRIBUIDORA")) Then
                    Distribuidora = DtGrupo.Rows(0).Item("DISTRIBUIDORA")
                End If
            End If

            ' SQL IN-list text for the price query. Whatever is set here is overwritten by both
            ' branches of the concept lookup below, so the list that reaches the price query
            ' always comes from there.
            Dim Conceptos As String = ""
            If Grupo = -1 Then
                Conceptos = " ('BCE', 'BS3', 'CFP', 'DSV', 'EXD', 'FP1', 'IN7', 'MDI', 'MIN', 'PS3', 'RT3', 'RT4', 'RT6', 'SI3') "
            End If

            ' Cargas las tablas necesarias para el cálculo de la tarifa
            Dim Cmd2 As New SqlClient.SqlCommand("SELECT * FROM REMUNERACIONESOPERADORES WHERE EMPRESA=@EMPRESA", Datos.db)
            Cmd2.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
            Dim Da2 As New SqlClient.SqlDataAdapter(Cmd2)
            Dim dtRemuneraciones As New DataTable
            Da2.Fill(dtRemuneraciones)
            ' Keeps every operator remuneration row of the company as a DataView in
            ' dvRemuneraciones.
            dvRemuneraciones = New DataView(dtRemuneraciones)

            ' One row per customer joining pool unit, calendar type and access tariff. Calendario
            ' and Tarifa go into the calendar, capacity and elevation queries, while
            ' PERIODOFACTURACION, NombreTarifa and Tarifa are read straight from row 0 later,
            ' which requires this query to return a row.
            Sql = "SELECT A.EMPRESA, A.CODABONADO, " &
                  " A.NOMBREABONADO, " &
                  " 	P.CODIGO AS Tarifa, P.tEXTO AS NombreTarifa, A.PERIODOFACTURACION, " &
                  "    	U.CALENDARIO, A.UNIDADPROGRAMACION, C.DESCRIPCION AS NOMBRECALENDARIO, A.EMPPEAJE AS DISTRIBUIDORA, A.MODODESVIO  " &
                  "     FROM ABONADOS A " &
                  "  	LEFT JOIN POOLUP U " &
                  "  		ON A.EMPRESA=U.EMPRESA " &
                  "  		AND A.UNIDADPROGRAMACION=U.CODIGO " &
                  "    left join tipo_calendario c " &
                  "       on u.empresa=c.empresa and u.calendario=c.tipo_calendario " &
                  " left join tarifaspeajes p on A.empresa=p.empresa and A.TARIFAPEAJE=p.codigo  " &
                  " WHERE A.EMPRESa = @empresa " &
                  " 	AND a.CODABONADO=@codabonado  "
            Dim CmdFecha = New SqlClient.SqlCommand(Sql, db)
            CmdFecha.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            CmdFecha.Parameters.Add("@codabonado", SqlDbType.Int).Value = Cliente
            ' A CommandTimeout of 0 makes ADO.NET wait without limit for the query.
            CmdFecha.CommandTimeout = 0
            Dim DaFecha = New SqlClient.SqlDataAdapter(CmdFecha)
            Dim DtFecha = New DataTable
            DaFecha.Fill(DtFecha)

            ' Calendar 1 and tariff -1 are the fallbacks when the customer row is missing or the
            ' join left the column null.
            Dim Calendario As Integer = 1
            Dim Tarifa As Integer = -1
            If DtFecha.Rows.Count = 1 Then
                If Not IsDBNull(DtFecha.Rows(0).Item("Calendario")) Then
                    Calendario = DtFecha.Rows(0).Item("Calendario")
                End If
                If Not IsDBNull(DtFecha.Rows(0).Item("Tarifa")) Then
                    Tarifa = DtFecha.Rows(0).Item("Tarifa")
                End If
            End If

            Dim cmdTipoTarifa As SqlClient.SqlCommand,
                DaTipoTarifa As SqlClient.SqlDataAdapter,
                DtTipoTarifa As DataTable,
                PorCapacidad As Boolean = False,
                CalculaDesvio As Boolean = False

            ' Loads the settings row of the group. Later steps test Rows.Count = 0 as "no group
            ' settings" and then take the default path: capacity payments, deviation, elevation,
            ' both remunerations and consumption profiled from the invoice.
            cmdTipoTarifa = New SqlClient.SqlCommand("SELECT * FROM INDEXADOGRUPO WHERE EMPRESA=@EMPRESA AND CODIGOGRUPO=@GRUPO", Datos.db)
            cmdTipoTarifa.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cmdTipoTarifa.Parameters.Add("@GRUPO", SqlDbType.Int).Value = Grupo
            DaTipoTarifa = New SqlClient.SqlDataAdapter(cmdTipoTarifa)
            DtTipoTarifa = New DataTable
            DaTipoTarifa.Fill(DtTipoTarifa)
            ' PorCapacidad turns on when PAGOSPORCAPACIDAD starts with "P" in any case, or is
            ' null; any other first letter keeps it off. With no settings row, both capacity
            ' payments and deviation are switched on.
            If DtTipoTarifa.Rows.Count = 1 Then
                If Not IsDBNull(DtTipoTarifa.Rows(0).Item("PAGOSPORCAPACIDAD")) Then
                    If DtTipoTarifa.Rows(0).Item("PAGOSPORCAPACIDAD").ToString.ToUpper.Substring(0, 1) = "P" Then
                        PorCapacidad = True
                    End If
                Else
                    PorCapacidad = True
                End If
                ' A null TIPODESVIOS becomes "E" in the in-memory row only, so that the later DSV
                ' check, which compares it with "S" or "A", sees a string instead of a null.
                If DtTipoTarifa.Rows(0).Item("TIPODESVIOS") Is System.DBNull.Value Then DtTipoTarifa.Rows(0).Item("TIPODESVIOS") = "E"
            Else
                PorCapacidad = True
                CalculaDesvio = True
            End If

            Dim dtConceptos As DataTable,
                cmdConceptosArray As SqlClient.SqlCommand,
                DaConceptosArray As SqlClient.SqlDataAdapter

            ' Concept codes configured for the group. They decide which price rows are summed into
            ' CMF and which concepts count for the deviation flag.
            cmdConceptosArray = New SqlClient.SqlCommand("SELECT CODIGOCONCEPTO AS CONCEPTO FROM INDEXADOGRUPOCONCEPTO WHERE EMPRESA=@EMPRESA AND CODIGOGRUPO=@GRUPO", db)
            cmdConceptosArray.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            cmdConceptosArray.Parameters.Add("@GRUPO", SqlDbType.Int).Value = Grupo
            DaConceptosArray = New SqlClient.SqlDataAdapter(cmdConceptosArray)

            dtConceptos = New DataTable
            DaConceptosArray.Fill(dtConceptos)

            ' With no configured concepts, the fourteen default codes are added, capacity payments
            ' are forced on and the IN-list is set to the same fourteen codes. The default list
            ' has no PC3, so CalculaDesvio keeps whatever the settings lookup gave it.
            If dtConceptos.Rows.Count = 0 Then
                Dim dr As DataRow

                dr = dtConceptos.NewRow
                dr("Concepto") = "BCE"
                dtConceptos.Rows.Add(dr)
                dr = dtConceptos.NewRow
                dr("Concepto") = "BS3"
                dtConceptos.Rows.Add(dr)
                dr = dtConceptos.NewRow
                dr("Concepto") = "CFP"
                dtConceptos.Rows.Add(dr)
                dr = dtConceptos.NewRow
                dr("Concepto") = "DSV"
                dtConceptos.Rows.Add(dr)
                dr = dtConceptos.NewRow
                dr("Concepto") = "EXD"
                dtConceptos.Rows.Add(dr)
                dr = dtConceptos.NewRow
                dr("Concepto") = "FP1"
                dtConceptos.Rows.Add(dr)
                dr = dtConceptos.NewRow
                dr("Concepto") = "IN7"
                dtConceptos.Rows.Add(dr)
                dr = dtConceptos.NewRow
                dr("Concepto") = "MDI"
                dtConceptos.Rows.Add(dr)
                dr = dtConceptos.NewRow
                dr("Concepto") = "MIN"
                dtConceptos.Rows.Add(dr)
                dr = dtConceptos.NewRow
                dr("Concepto") = "PS3"
                dtConceptos.Rows.Add(dr)
                dr = dtConceptos.NewRow
                dr("Concepto") = "RT3"
                dtConceptos.Rows.Add(dr)
                dr = dtConceptos.NewRow
                dr("Concepto") = "RT4"
                dtConceptos.Rows.Add(dr)
                dr = dtConceptos.NewRow
                dr("Concepto") = "RT6"
                dtConceptos.Rows.Add(dr)
                dr = dtConceptos.NewRow
                dr("Concepto") = "SI3"
                dtConceptos.Rows.Add(dr)

                PorCapacidad = True

                Conceptos = " ('BCE', 'BS3', 'CFP', 'DSV', 'EXD', 'FP1', 'IN7', 'MDI', 'MIN', 'PS3', 'RT3', 'RT4', 'RT6', 'SI3') "
            Else
                ' Builds the IN-list from the configured codes, upper-cased and with single quotes
                ' doubled. When capacity payments apply, PC3 is left out because its amounts are
                ' added later from PagosPropios. Example: rows BCE, pc3, DSV with PorCapacidad on
                ' give " ('BCE','DSV') "; with it off they give " ('BCE','PC3','DSV') ". The
                ' trailing comma is cut before the closing bracket.
                Conceptos = " ("

                For cont = 0 To dtConceptos.Rows.Count - 1
                    If Not PorCapacidad OrElse dtConceptos.Rows(cont)("CONCEPTO").ToString.ToUpper <> "PC3" Then
                        Conceptos = Conceptos & "'" & dtConceptos.Rows(cont)("CONCEPTO").ToString.ToUpper.Replace("'", "''") & "'"
                        Conceptos = Conceptos & ","
                    End If
                Next
                Conceptos = Conceptos.Substring(0, Conceptos.Length - 1)  ' Quitar última coma
                Conceptos = Conceptos & ") "
            End If

            ' Holds every configured code, PC3 included. Any PC3 in it enables deviation, which
            ' together with PorCapacidad triggers the capacity payment step.
            Dim Tarifas(dtConceptos.Rows.Count - 1) As String
            For cont = 0 To dtConceptos.Rows.Count - 1
                Tarifas(cont) = dtConceptos.Rows(cont).Item("CONCEPTO")
                If Tarifas(cont).ToUpper = "PC3" Then CalculaDesvio = True
            Next

            Dim ExportarOrigenLecturas As Boolean = False
            Dim cmdFechasLectura As SqlClient.SqlCommand

            ' Requires exactly one reading for the customer in the given year and period; that row
            ' supplies HastaLectu and, if needed, the fallback start date.
            cmdFechasLectura = New SqlClient.SqlCommand("SELECT AÑOLECTURA, BIMLECTURA, CODABONADO, FECHALECTURA, FECHALECTURAANT FROM LECTURAS WHERE EMPRESA=@EMPRESA AND AÑOLECTURA=@AÑO AND BIMLECTURA=@MES AND CODABONADO=@CLIENTE", db)
            cmdFechasLectura.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cmdFechasLectura.Parameters.Add("@AÑO", SqlDbType.Int).Value = Año
            cmdFechasLectura.Parameters.Add("@MES", SqlDbType.Int).Value = Periodo
            cmdFechasLectura.Parameters.Add("@CLIENTE", SqlDbType.Int).Value = Cliente
            Dim DaFechasLectura As New SqlClient.SqlDataAdapter(cmdFechasLectura)
            Dim Dt As New DataTable
            DaFechasLectura.Fill(Dt)

            ' Zero or several readings show a message and leave, with Importe untouched.
            If Dt.Rows.Count <> 1 Then
                MessageBox.Show("El cliente no tiene lecturas que facturar en ese periodo", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim cmd As SqlClient.SqlCommand,
            Da As SqlClient.SqlDataAdapter

            ' Looks up the previous period's reading to find where this one starts. Example:
            ' Periodo 1 of 2021 queries 2020 and period 12 when PERIODOFACTURACION is "MES" (any
            ' case), or period 6 otherwise; Periodo 5 of 2021 queries 2021 period 4.
            cmd = New SqlClient.SqlCommand("SELECT AÑOLECTURA, BIMLECTURA, CODABONADO, FECHALECTURA, FECHALECTURAANT FROM LECTURAS WHERE EMPRESA=@EMPRESA AND AÑOLECTURA=@AÑO AND BIMLECTURA=@MES AND CODABONADO=@CLIENTE ORDER BY AÑOLECTURA DESC, BIMLECTURA DESC", db)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cmd.Parameters.Add("@CLIENTE", SqlDbType.Int).Value = Cliente
            cmd.Parameters.Add("@AÑO", SqlDbType.Int).Value = IIf(Periodo - 1 = 0, Año - 1, Año)
            cmd.Parameters.Add("@MES", SqlDbType.Int).Value = IIf(Periodo - 1 = 0, IIf(DtFecha.Rows(0).Item("PERIODOFACTURACION").ToString.ToUpper = "MES", 12, 6), Periodo - 1)
            cmd.CommandTimeout = 0
            Da = New SqlClient.SqlDataAdapter(cmd)

            Dim dtFechaAnt As DataTable = New DataTable
            Da.Fill(dtFechaAnt)

            ' When neither an earlier reading nor FECHALECTURAANT is available, DesdeLectu stays
            ' at the DateTime default value.
            Dim DesdeLectu As DateTime

            ' With no earlier reading, DesdeLectu takes FECHALECTURAANT of the current reading.
            If dtFechaAnt.Rows.Count = 1 Then
                ' A previous reading's FECHALECTURA marks the start, parsed from the text form of
                ' the stored value.
                DesdeLectu = DateTime.Parse(dtFechaAnt.Rows(0)("fechalectura"))
            ElseIf Not IsDBNull(Dt.Rows(0).Item("FECHALECTURAANT")) Then
                DesdeLectu = DateTime.Parse(Dt.Rows(0).Item("FECHALECTURAANT"))
            End If

            ' The current reading's date marks the end of the period.
            Dim HastaLectu As DateTime = DateTime.Parse(Dt.Rows(0).Item("FECHALECTURA"))

            ' By default the first day is counted and the last day is not; a distributor criteria
            ' row can change either.
            Dim IncluyeDesde As Boolean = True
            Dim IncluyeHasta As Boolean = False

            ' Each flag is true only when the stored text starts with "S" in any case. Without
            ' exactly one row, the defaults stay.
            cmd = New SqlClient.SqlCommand("SELECT FECHAINICIAL, FECHAFINAL FROM DISTRIBUIDORASCRITERIOSFECHAS WHERE EMPRESA=@EMPRESA AND DISTRIBUIDORA=@DISTRI", db)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cmd.Parameters.Add("@DISTRI", SqlDbType.Int).Value = Distribuidora
            Da = New SqlClient.SqlDataAdapter(cmd)
            Dt = New DataTable
            Da.Fill(Dt)

            If Dt.Rows.Count = 1 Then

                If Dt.Rows(0).Item("FECHAINICIAL").ToString.ToUpper.Substring(0, 1) = "S" Then
                    IncluyeDesde = True
                Else
                    IncluyeDesde = False
                End If

                If Dt.Rows(0).Item("FECHAFINAL").ToString.ToUpper.Substring(0, 1) = "S" Then
                    IncluyeHasta = True
                Else
                    IncluyeHasta = False
                End If
            End If

            ' Example: a reading from 01/03 to 31/03 with default flags covers 01/03 to 30/03;
            ' with FECHAINICIAL "N" and FECHAFINAL "S" it covers 02/03 to 31/03.
            If Not IncluyeDesde Then DesdeLectu = DesdeLectu.AddDays(+1)
            If Not IncluyeHasta Then HastaLectu = HastaLectu.AddDays(-1)

            ' creamos un array de los conceptos para pasarlo a la consulta
            Dim aronconceptos(dtConceptos.Rows.Count - 1) As String
            ' Plain string copy of the concept codes, later filtered when no prices are found.
            For cont = 0 To dtConceptos.Rows.Count - 1
                aronconceptos(cont) = dtConceptos.Rows(cont).Item("CONCEPTO")
            Next

            ' Si el calendario no existe para todos los conceptos de la tarifa, o es TPN_DUMMY, en este caso no se calcula la curva (debe asignarse el TOTDSV del fichero)
            ' este array estará vacío al comprobarse en el IF inmediatamente posterior
            Dim aronconceptosSinCalendario() As String = Nothing

            ' One command whose @EMPRESA, @FECHAINICIO and @FECHAFIN parameters are reused by the
            ' price, calendar, capacity, bars and K-estimate queries below. Only CommandText
            ' changes, so these parameters must stay defined for all of them.
            Dim Command As New SqlClient.SqlCommand
            Command.Connection = db
            Command.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            Command.Parameters.Add("@FECHAINICIO", SqlDbType.DateTime).Value = DesdeLectu
            Command.Parameters.Add("@FECHAFIN", SqlDbType.DateTime).Value = HastaLectu
            ds = New DataSet

            Dim SeccionPasarela As String = "CostesOMIEyREE"
            Dim TablaLeidaPasarela As String = ""
            Dim TablaPasarela As String = ""
            If Datos.CierreLiqui <> "" Then
                ' Hay un cierre distinto de vacío --> Cálculo con precios históricos
                ExportarOrigenLecturas = True
                TablaPasarela = "PoolPreciosREEHistorico"
            Else
                ' Cierre vacío --> Cálculo con precios no históricos (los últimos)
                ExportarOrigenLecturas = False
                TablaPasarela = "PoolPreciosREE"
            End If

            Dim SqlPasarela As String = ""
            TablaLeidaPasarela = "CMF"

            ' Sums every listed concept per date into one row labelled CMF, treating missing hours
            ' as 0. Example: BCE 40 and DSV 2 at hour 1 of a day give CMF Hora1 42. The historic
            ' table also filters on the closing code.
            SqlPasarela = "SELECT EMPRESA, 'CMF' as CONCEPTO, FECHA, SUM(isnull(HORA1 ,0)) AS HORA1,  SUM(isnull(HORA2 ,0)) AS HORA2,  SUM(isnull(HORA3 ,0)) AS HORA3,  SUM(isnull(HORA4 ,0)) AS HORA4,  SUM(isnull(HORA5 ,0)) AS HORA5,  SUM(isnull(HORA6 ,0)) AS HORA6,  SUM(isnull(HORA7 ,0)) AS HORA7,  SUM(isnull(HORA8 ,0)) AS HORA8,  SUM(isnull(HORA9 ,0)) AS HORA9,  SUM(isnull(HORA10,0)) AS HORA10, SUM(isnull(HORA11,0)) AS HORA11, SUM(isnull(HORA12,0)) AS HORA12, SUM(isnull(HORA13,0)) AS HORA13, SUM(isnull(HORA14,0)) AS HORA14, SUM(isnull(HORA15,0)) AS HORA15, SUM(isnull(HORA16,0)) AS HORA16, SUM(isnull(HORA17,0)) AS HORA17, SUM(isnull(HORA18,0)) AS HORA18, SUM(isnull(HORA19,0)) AS HORA19, SUM(isnull(HORA20,0)) AS HORA20, SUM(isnull(HORA21,0)) AS HORA21, SUM(isnull(HORA22,0)) AS HORA22, SUM(isnull(HORA23,0)) AS HORA23, SUM(isnull(HORA24,0)) AS HORA24, SUM(isnull(HORA25,0)) AS HORA25 " _
                      & "   FROM " & TablaPasarela & " WHERE EMPRESA =@EMPRESA" _
                      & "      AND  CONCEPTO IN " & Conceptos _
                      & "      AND FECHA >= @FECHAINICIO " _
                      & "      AND FECHA <= @FECHAFIN " _
                      & IIf(ExportarOrigenLecturas, " AND CIERRE=@CIERRE ", "") _
                      & "       GROUP BY EMPRESA, FECHA " _
                      & "       ORDER BY FECHA "
            ' @CIERRE is added only when the historic table is read, matching the text that the
            ' IIf inserted.
            If ExportarOrigenLecturas Then Command.Parameters.Add("@CIERRE", SqlDbType.VarChar).Value = CierreLiqui

            Command.Connection = db
            Command.CommandText = SqlPasarela
            Da = New SqlClient.SqlDataAdapter(Command)
            ' Filled into a table named CMF, which is the first table in the data set; the later
            ' search for the CMF index relies on that.
            Da.Fill(ds, TablaLeidaPasarela)

            ' Carga calendarios de hora verano y hora invierno, calcular las horas de cada tipo.
            If CalculaDesvio AndAlso PorCapacidad Then
                ' Runs only when deviation and capacity payments are both on, and adds each hour's
                ' capacity payment value to the summed CMF price.
                Dim sqlCalendario2 As String

                sqlCalendario2 = "SELECT CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) AS FECHA, HORA1, HORA2, HORA3, HORA4, HORA5, HORA6, HORA7, HORA8, HORA9, HORA10, HORA11, HORA12, HORA13, HORA14, HORA15, HORA16, HORA17, HORA18, HORA19, HORA20, HORA21, HORA22, HORA23, HORA24, HORA25 FROM CALENDARIOHORAS " _
                               & " WHERE EMPRESA=@EMPRESA " _
                               & " AND CALENDARIO=" & Calendario _
                               & " AND TARIFA=" & Tarifa _
                               & "     and CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) >= @FECHAINICIO and CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) <= @FECHAFIN ORDER BY AÑO, MES, DIA"
                Command.CommandText = sqlCalendario2
                Da = New SqlClient.SqlDataAdapter(Command)
                ' Calendar rows give, per date, the period number of each hour; they are ordered
                ' by date like CMF.
                Da.Fill(ds, "Calendario2")

                ' Cargamos los calendarios con el valor de pagos por capacidad para cada tarifa
                sqlCalendario2 = "SELECT * FROM PoolPagosCapacidadTarifas " _
                               & " WHERE EMPRESA=@EMPRESA " _
                               & " AND TARIFA=" & Tarifa & " "
                Command.CommandText = sqlCalendario2
                Da = New SqlClient.SqlDataAdapter(Command)
                ' Capacity payment values per period and validity range for the customer's tariff.
                Da.Fill(ds, "PagosPropios")

                Dim FalloDefinicion As Boolean = False
                Dim dvPagos As New DataView(ds.Tables("PagosPropios"))
                ' CMF row i and Calendario2 row i are taken as the same day, so both tables need
                ' one row per date with the same dates in the same order.
                For filas As Integer = 0 To ds.Tables(TablaLeidaPasarela).Rows.Count - 1
                    Dim numHoras As Integer = 24

                    ' DayOfWeek 0 is Sunday, and a Sunday after the 24th is the last Sunday of the
                    ' month. Example: Sunday 27 October has 25 hours, Sunday 31 March has 23,
                    ' Sunday 20 October keeps 24.
                    If DateTime.Parse(ds.Tables(TablaLeidaPasarela).Rows(filas).Item("Fecha")).Month = 10 AndAlso DateTime.Parse(ds.Tables(TablaLeidaPasarela).Rows(filas).Item("Fecha")).DayOfWeek = 0 AndAlso DateTime.Parse(ds.Tables(TablaLeidaPasarela).Rows(filas).Item("Fecha")).Day > 24 Then
                        numHoras = 25
                    ElseIf DateTime.Parse(ds.Tables(TablaLeidaPasarela).Rows(filas).Item("Fecha")).Month = 3 AndAlso DateTime.Parse(ds.Tables(TablaLeidaPasarela).Rows(filas).Item("Fecha")).DayOfWeek = 0 AndAlso DateTime.Parse(ds.Tables(TablaLeidaPasarela).Rows(filas).Item("Fecha")).Day > 24 Then
                        numHoras = 23
                    End If
                    For HoraNumero = 1 To numHoras
                        ' Keeps payment rows for that hour's calendar period whose validity covers
                        ' the date, where a null FECHAHASTA means still valid.
                        dvPagos.RowFilter = "Periodo=" & ds.Tables("Calendario2").Rows(filas).Item("Hora" & HoraNumero) & " AND FECHADESDE <='" & Format(DateTime.Parse(ds.Tables(TablaLeidaPasarela).Rows(filas).Item("Fecha")), "dd/MM/yyyy") & "' AND (FECHAHASTA >='" & Format(DateTime.Parse(ds.Tables(TablaLeidaPasarela).Rows(filas).Item("Fecha")), "dd/MM/yyyy") & "' OR FECHAHASTA IS NULL )"
                        If dvPagos.ToTable.Rows.Count = 0 Then
                            FalloDefinicion = True
                            ds.Tables(TablaLeidaPasarela).Rows(filas).Item("Hora" & HoraNumero) += 0
                        Else
                            ' Example: hour 5 is period 3 whose first matching Valor is 1.2, so a
                            ' CMF Hora5 of 48 becomes 49.2. A missing definition adds 0 and raises
                            ' the warning shown after the loop.
                            ds.Tables(TablaLeidaPasarela).Rows(filas).Item("Hora" & HoraNumero) += dvPagos(0).Item("Valor")
                        End If
                    Next
                Next
                ' Removing the helper tables leaves CMF as the only table, keeping it at index 0.
                ds.Tables.Remove("PagosPropios")
                ds.Tables.Remove("Calendario2")

                If FalloDefinicion Then MessageBox.Show("Falta Algún Dato de Pagos Por Capacidad para alguno de los periodos de alguna tarifa", "Welnerio")
            End If

            If ds.Tables(TablaLeidaPasarela).Rows.Count = 0 Then
                ' El calendario no existe para todos los conceptos de la tarifa
                ds.Tables.Remove(TablaLeidaPasarela)
                ' An empty CMF is put back so that the per-day loops below run zero times.
                ds.Tables.Add(TablaLeidaPasarela)

                ' Copies every concept code that is not literally "CMF", so the resulting list
                ' holds the configured codes without one of that name, then trims the array to the
                ' number copied.
                Dim tmpTarifa As String() = aronconceptos.Clone
                aronconceptosSinCalendario = aronconceptos.Clone
                Dim cont As Integer = 0

                For Each uncont As String In tmpTarifa
                    If uncont <> TablaLeidaPasarela Then
                        aronconceptosSinCalendario(cont) = uncont
                        cont += 1
                    End If
                Next
                Array.Resize(aronconceptosSinCalendario, cont)

            End If

            ' After an empty price result, both concept arrays point to this filtered copy.
            If aronconceptosSinCalendario IsNot Nothing Then
                aronconceptos = aronconceptosSinCalendario
                Erase Tarifas
                Tarifas = aronconceptos
            End If

            Dim FilasMaximas As Integer = 0,
                TablaConFilasMaximas As Integer = 0

            ' Finds the table with the most rows and its index among those loaded so far.
            For NumeroCalendario As Integer = 0 To ds.Tables.Count - 1
                If ds.Tables(NumeroCalendario).Rows.Count > FilasMaximas Then
                    FilasMaximas = ds.Tables(NumeroCalendario).Rows.Count
                    TablaConFilasMaximas = NumeroCalendario
                End If
            Next

            ' The main hourly calendar, loaded through the shared command and again ordered by
            ' date so that its row i matches CMF row i in the elevation step.
            Command.CommandText = "SELECT CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) AS FECHA, HORA1, HORA2, HORA3, HORA4, HORA5, HORA6, HORA7, HORA8, HORA9, HORA10, HORA11, HORA12, HORA13, HORA14, HORA15, HORA16, HORA17, HORA18, HORA19, HORA20, HORA21, HORA22, HORA23, HORA24, HORA25 FROM CALENDARIOHORAS " _
                               & " WHERE EMPRESA=@EMPRESA " _
                               & " AND CALENDARIO=" & Calendario _
                               & " AND TARIFA=" & Tarifa _
                               & "     and CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) >= @FECHAINICIO and CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) <= @FECHAFIN ORDER BY AÑO, MES, DIA"
            Da = New SqlClient.SqlDataAdapter(Command)
            Da.Fill(ds, "Calendario")

            ' CostesFinales copies CMF day by day and sets the row count that the later cost,
            ' remuneration and liquidation loops iterate over.
            ds.Tables.Add("CostesFinales")
            ds.Tables("CostesFinales").Columns.Add("Fecha", Type.GetType("System.DateTime"))
            For i = 1 To 25
                ds.Tables("CostesFinales").Columns.Add("Hora" & i, Type.GetType("System.Double"))
            Next
            ' Cálculo de los costes por conceptos de un operador
            TablaLeidaPasarela = "CMF"
            For Fila = 0 To ds.Tables(TablaLeidaPasarela).Rows.Count - 1
                ' Rellenar filas de ds.Tables("CostesFinales")
                Dim drNueva As DataRow = ds.Tables("CostesFinales").NewRow
                drNueva("Fecha") = ds.Tables(TablaLeidaPasarela).Rows(Fila).Item("Fecha")
                Dim Horas As Integer = 24
                ' Only the 25-hour day is special here, so a 23-hour day still copies hours 1 to
                ' 24.
                If DateTime.Parse(drNueva("Fecha")).Month = 10 AndAlso DateTime.Parse(drNueva("Fecha")).DayOfWeek = 0 AndAlso DateTime.Parse(drNueva("Fecha")).Day > 24 Then
                    Horas = 25
                End If
                For uncont = 1 To Horas
                    Dim Resultado As Double = 0
                    ' A null hour is written back as 0 into CMF itself, so later reads of that
                    ' hour also see 0.
                    If ds.Tables(TablaLeidaPasarela).Rows(Fila).Item("Hora" & uncont) Is DBNull.Value Then ds.Tables(TablaLeidaPasarela).Rows(Fila).Item("Hora" & uncont) = 0
                    Resultado = ds.Tables(TablaLeidaPasarela).Rows(Fila).Item("Hora" & uncont)
                    drNueva("Hora" & uncont) = Resultado
                Next
                ds.Tables("CostesFinales").Rows.Add(drNueva)
            Next

            ' Lee/Calcula Elevado a Barras de central
            Dim calculaEBC As Boolean = False
            ' Elevation applies with no settings row, or when elevadobarras equals "S" exactly.
            If DtTipoTarifa.Rows.Count = 0 Then
                calculaEBC = True
            Else
                If DtTipoTarifa.Rows(0).Item("elevadobarras") = "S" Then
                    calculaEBC = True
                End If
            End If
            If calculaEBC Then

                ' Hay que leer las perdidas
                Dim PerdidasExportadasFichero As Boolean = False
                ' Any error while reading the company flag shows its message and falls back to
                ' computing elevation from the bars coefficients.
                Try
                    Dim comandoPerdidasAtipicas = New SqlClient.SqlCommand("SELECT ISNULL(PERDIDASIMPORTADASFICHERO,0) FROM EMPRESA WHERE CODIGOEMPRESA=@EMPRESA", db)
                    comandoPerdidasAtipicas.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                    ' Opens the shared connection only if needed and leaves it open afterwards.
                    If db.State <> ConnectionState.Open Then db.Open()
                    If comandoPerdidasAtipicas.ExecuteScalar = 1 Then PerdidasExportadasFichero = True Else PerdidasExportadasFichero = False
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Welnerio")
                    PerdidasExportadasFichero = False
                End Try

                ' Cargar Barras de Central
                Dim cmdNuevas As New SqlClient.SqlCommand("SELECT * FROM EMPRESA  WHERE CODIGOEMPRESA=@EMPRESA", db)
                cmdNuevas.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                Dim DaNuevas As New SqlClient.SqlDataAdapter(cmdNuevas)
                Dim DtNuevas As New DataTable
                DaNuevas.Fill(DtNuevas)
                ' With losses taken from a file, historic real losses are read directly as
                ' TotalElevacion; otherwise TotalElevacion is computed from the bars coefficients
                ' and the K estimates.
                If PerdidasExportadasFichero Then
                    Dim cmdSubsistema As SqlClient.SqlCommand,
                        subsistema As String

                    ' A customer without a pool unit subsystem gets 'PENINSULA' through ISNULL; no
                    ' row at all leaves subsistema as Nothing, and the If below passes an empty
                    ' string instead.
                    cmdSubsistema = New SqlClient.SqlCommand("select isnull(u.subsistema,'PENINSULA') from abonados a inner join poolup u on a.empresa=u.empresa and a.unidadprogramacion=u.codigo where a.empresa=@EMPRESA and a.codabonado=" & Cliente & " ", db)
                    cmdSubsistema.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                    If db.State <> ConnectionState.Open Then db.Open()
                    subsistema = cmdSubsistema.ExecuteScalar

                    Dim sqlik As String,
                        comandopk As SqlClient.SqlCommand,
                        dapk As SqlClient.SqlDataAdapter

                    ' Dates are inlined as text in the local date format, while company, territory
                    ' and closing code travel as parameters.
                    sqlik = "SELECT [Fecha],[Hora1],[Hora2],[Hora3],[Hora4],[Hora5],[Hora6],[Hora7],[Hora8],[Hora9],[Hora10]," _
                          & "[Hora11],[Hora12],[Hora13],[Hora14],[Hora15],[Hora16],[Hora17],[Hora18],[Hora19],[Hora20]," _
                          & "[Hora21],[Hora22],[Hora23],[Hora24],[Hora25] FROM [PoolPerdidasRealesHistorico] " _
                          & " WHERE EMPRESA=@EMPRESA" _
                          & " AND TERRITORIO=@TERRITORIO AND CIERRE=@CIERRE AND " _
                          & "TARIFA=" & Tarifa & " " _
                          & " AND FECHA >='" & DesdeLectu & "' AND FECHA <='" & HastaLectu & "'" _
                          & " ORDER BY FECHA"
                    comandopk = New SqlClient.SqlCommand(sqlik, db)
                    comandopk.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                    comandopk.Parameters.Add("@TERRITORIO", SqlDbType.VarChar).Value = If(subsistema, "")
                    comandopk.Parameters.Add("@CIERRE", SqlDbType.VarChar).Value = If(CierreLiqui, "")
                    dapk = New SqlClient.SqlDataAdapter(comandopk)
                    dapk.Fill(ds, "TotalElevacion")

                Else
                    Dim SqlBarras As String

                    ' Cargas las tablas necesarias para el cálculo de la tarifa
                    SqlBarras = "SELECT * FROM BARRASDECENTRAL " _
                        & " WHERE EMPRESA=@EMPRESA " _
                        & " AND TARIFA=" & Tarifa & " "
                    ' Coefficients of the customer's tariff per calendar period, looked up hour by
                    ' hour below.
                    Command.CommandText = SqlBarras
                    Da = New SqlClient.SqlDataAdapter(Command)
                    Da.Fill(ds, "BarrasCentral")
                    ' ElevacionBC holds, per day and hour, the coefficient of that hour's calendar
                    ' period.
                    ds.Tables.Add("ElevacionBC")
                    ds.Tables("ElevacionBC").Columns.Add("Fecha", Type.GetType("System.DateTime"))
                    For i = 1 To 25
                        ds.Tables("ElevacionBC").Columns.Add("Hora" & i, Type.GetType("System.Double"))
                    Next
                    ' K estimates per date, whose hour columns are named with two digits (Hora01
                    ' to Hora25).
                    SqlBarras = "SELECT * FROM POOLKESTIMADAS " _
                        & " WHERE EMPRESA=@EMPRESA " _
                        & " AND FECHA >=@FECHAINICIO " _
                        & " AND FECHA <=@FECHAFIN ORDER BY FECHA"
                    Command.CommandText = SqlBarras
                    Da = New SqlClient.SqlDataAdapter(Command)
                    Da.Fill(ds, "KEstimadas")

                    ' Sobre las tablas creadas, realiza los calculos
                    ' Calculamos el elevado a barras de central
                    ds.Tables.Add("TotalElevacion")
                    ' TotalElevacion ends up with one row per CMF date, each hour holding
                    ' coefficient times K rounded to one decimal.
                    ds.Tables("TotalElevacion").Columns.Add("Fecha", Type.GetType("System.DateTime"))
                    For i = 1 To 25
                        ds.Tables("TotalElevacion").Columns.Add("Hora" & i, Type.GetType("System.Double"))
                    Next
                    Dim MissingCoeficiente As Boolean = False
                    Dim dvECB As New DataView(ds.Tables("BarrasCentral"))
                    ' CMF row i is paired with Calendario row i, so the calendar must have a row
                    ' for every priced date in the same order.
                    For filas As Integer = 0 To ds.Tables(TablaLeidaPasarela).Rows.Count - 1
                        Dim dr As DataRow = ds.Tables("ElevacionBC").NewRow
                        dr("Fecha") = ds.Tables(TablaLeidaPasarela).Rows(filas).Item("Fecha")
                        Dim numHoras As Integer = 24
                        If DateTime.Parse(ds.Tables(TablaLeidaPasarela).Rows(filas).Item("Fecha")).Month = 10 AndAlso DateTime.Parse(ds.Tables(TablaLeidaPasarela).Rows(filas).Item("Fecha")).DayOfWeek = 0 AndAlso DateTime.Parse(ds.Tables(TablaLeidaPasarela).Rows(filas).Item("Fecha")).Day > 24 Then
                            numHoras = 25
                        ElseIf DateTime.Parse(ds.Tables(TablaLeidaPasarela).Rows(filas).Item("Fecha")).Month = 3 AndAlso DateTime.Parse(ds.Tables(TablaLeidaPasarela).Rows(filas).Item("Fecha")).DayOfWeek = 0 AndAlso DateTime.Parse(ds.Tables(TablaLeidaPasarela).Rows(filas).Item("Fecha")).Day > 24 Then
                            numHoras = 23
                        End If
                        For HoraNumero = 1 To numHoras
                            ' An hour whose period has no coefficient gets 0 and sets the flag for
                            ' the warning below.
                            dvECB.RowFilter = "Periodo=" & ds.Tables("Calendario").Rows(filas).Item("Hora" & HoraNumero)
                            If dvECB.ToTable.Rows.Count = 0 Then
                                MissingCoeficiente = True
                                dr("Hora" & HoraNumero) = 0
                            Else
                                dr("Hora" & HoraNumero) = dvECB(0).Item("Valor")
                            End If
                        Next
                        ds.Tables("ElevacionBC").Rows.Add(dr)
                    Next
                    If MissingCoeficiente Then MessageBox.Show("Falta Coeficiente de Barras de Central para alguno de los periodos", "Welnerio")

                    ' Calculamos las curvas elevadas, recorremos las k estimadas y multiplicamos * la elevacion calculada
                    Dim dvk As New DataView(ds.Tables("KEstimadas")),
                        dvEBC As New DataView(ds.Tables("ElevacionBC"))

                    For filas As Integer = 0 To ds.Tables(TablaLeidaPasarela).Rows.Count - 1
                        Dim dr As DataRow = ds.Tables("TotalElevacion").NewRow
                        Dim numHoras As Integer = 24
                        dr("Fecha") = ds.Tables(TablaLeidaPasarela).Rows(filas).Item("Fecha")
                        ' The date filters compare against the date's text form, so each view
                        ' keeps only that day's K and elevation rows.
                        dvk.RowFilter = "Fecha='" & dr("FEcha") & "'"
                        dvEBC.RowFilter = "Fecha='" & dr("FEcha") & "'"

                        If DateTime.Parse(dr("Fecha")).Month = 10 AndAlso DateTime.Parse(dr("Fecha")).DayOfWeek = 0 AndAlso DateTime.Parse(dr("Fecha")).Day > 24 Then
                            numHoras = 25
                        End If
                        For HoraNumero = 1 To numHoras
                            Dim K As Double = 1
                            Dim ElevacionBarras As Double = 0
                            ' Elevacion de Barras Central
                            If dvEBC.ToTable.Rows.Count = 0 Then
                                ElevacionBarras = 0
                            Else
                                ' A missing elevation row or null hour counts as 0; otherwise the
                                ' value is taken from ElevacionBC by position, which is the same
                                ' row the date filter found since both were built from the same
                                ' CMF loop.
                                If dvEBC.ToTable.Rows(0).Item("Hora" & HoraNumero) Is DBNull.Value Then
                                    ElevacionBarras = 0
                                Else
                                    ElevacionBarras = ds.Tables("ElevacionBC").Rows(filas).Item("Hora" & HoraNumero)
                                End If
                            End If
                            ' Estimadas
                            If dvk.ToTable.Rows.Count <> 0 Then
                                ' K defaults to 1 when no estimate row exists for the date or the
                                ' hour is null.
                                If dvk.ToTable.Rows(0).Item("Hora" & Format(HoraNumero, "00")) Is DBNull.Value Then
                                    K = 1
                                Else
                                    K = dvk.ToTable.Rows(0).Item("Hora" & Format(HoraNumero, "00"))
                                End If
                            End If

                            ' Example: a coefficient of 5.3 with K 1.02 gives 5.406, stored as
                            ' 5.4.
                            dr("Hora" & HoraNumero) = Math.Round(ElevacionBarras * K, 1)
                        Next
                        ds.Tables("TotalElevacion").Rows.Add(dr)
                    Next

                End If
            End If

            ' Operator remuneration OS is built with no settings row or when
            ' RemuneracionesOperadores is "A" or "S", which are exactly the cases the remuneration
            ' sum reads it in.
            If DtTipoTarifa.Rows.Count = 0 OrElse DtTipoTarifa.Rows(0).Item("RemuneracionesOperadores").ToString.ToUpper = "A" OrElse DtTipoTarifa.Rows(0).Item("RemuneracionesOperadores").ToString.ToUpper = "S" Then
                ' OS
                ds.Tables.Add("RemuneracionOS")
                ds.Tables("RemuneracionOS").Columns.Add("Fecha", Type.GetType("System.DateTime"))
                For i = 1 To 25
                    ds.Tables("RemuneracionOS").Columns.Add("Hora" & i, Type.GetType("System.Double"))
                Next

                For Fila = 0 To ds.Tables(TablaLeidaPasarela).Rows.Count - 1
                    Dim drNueva As DataRow = ds.Tables("RemuneracionOS").NewRow
                    drNueva("Fecha") = ds.Tables(TablaLeidaPasarela).Rows(Fila).Item("Fecha")
                    Dim Horas As Integer = 24
                    If DateTime.Parse(drNueva("Fecha")).Month = 10 AndAlso DateTime.Parse(drNueva("Fecha")).DayOfWeek = 0 AndAlso DateTime.Parse(drNueva("Fecha")).Day > 24 Then
                        Horas = 25
                    End If
                    For cont = 1 To Horas
                        ' Every hour of a day gets the same value, obtained for the date's year
                        ' and month with the code "OS".
                        drNueva("Hora" & cont) = Datos.DimeRemuneracionOperadores(DateTime.Parse(drNueva("Fecha")).Year, DateTime.Parse(drNueva("Fecha")).Month, "OS")
                    Next
                    ds.Tables("RemuneracionOS").Rows.Add(drNueva)
                Next
            End If

            ' OM is built for every group setting but "S", as the check at 831 charges OM for all
            ' of them, so both lists must change together.
            If DtTipoTarifa.Rows.Count = 0 OrElse DtTipoTarifa.Rows(0).Item("RemuneracionesOperadores").ToString.ToUpper <> "S" Then
                ' OM
                ds.Tables.Add("RemuneracionOM")
                ds.Tables("RemuneracionOM").Columns.Add("Fecha", Type.GetType("System.DateTime"))
                For i = 1 To 25
                    ds.Tables("RemuneracionOM").Columns.Add("Hora" & i, Type.GetType("System.Double"))
                Next

                For Fila = 0 To ds.Tables(TablaLeidaPasarela).Rows.Count - 1
                    Dim drNueva As DataRow = ds.Tables("RemuneracionOM").NewRow
                    drNueva("Fecha") = ds.Tables(TablaLeidaPasarela).Rows(Fila).Item("Fecha")
                    Dim Horas As Integer = 24
                    If DateTime.Parse(drNueva("Fecha")).Month = 10 AndAlso DateTime.Parse(drNueva("Fecha")).DayOfWeek = 0 AndAlso DateTime.Parse(drNueva("Fecha")).Day > 24 Then
                        Horas = 25
                    End If
                    For cont = 1 To Horas
                        ' Same monthly value per hour as for OS, requested with the code "OM".
                        drNueva("Hora" & cont) = Datos.DimeRemuneracionOperadores(DateTime.Parse(drNueva("Fecha")).Year, DateTime.Parse(drNueva("Fecha")).Month, "OM")
                    Next
                    ds.Tables("RemuneracionOM").Rows.Add(drNueva)
                Next

            End If
            ' Column prefix for the consumption table: "Hora" for curves, "ConsumoH" for profiled
            ' consumption, and empty until one of the branches below sets it.
            Dim PerfiladoTabla As String = ""

            Dim dtPerfilada As DataTable
            Dim cmdConsumoPerfilado As SqlClient.SqlCommand,
                DaConsumoPerfilado As SqlClient.SqlDataAdapter

            ' Without group settings, consumption comes from the toll invoice's six period totals,
            ' spread over days and hours by the profiler; this reads row 0 directly, so the
            ' invoice row must exist.
            If DtTipoTarifa.Rows.Count = 0 Then
                Dim dtConsumoPerfilado As New DataTable

                cmdConsumoPerfilado = New SqlClient.SqlCommand("SELECT TOTCONSUMOP1,TOTCONSUMOP2,TOTCONSUMOP3,TOTCONSUMOP4,TOTCONSUMOP5,TOTCONSUMOP6 FROM FACTURAPEAJE WHERE EMPRESA=@EMPRESA aND AÑO=" & Año & " aND MES=" & Periodo & " AND CODABONADO=" & Cliente & " AND NUMFACTURA=@NUMFACTURA", db)
                cmdConsumoPerfilado.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
                cmdConsumoPerfilado.Parameters.Add("@NUMFACTURA", SqlDbType.VarChar).Value = If(NumFactura, "")
                DaConsumoPerfilado = New SqlClient.SqlDataAdapter(cmdConsumoPerfilado)
                DaConsumoPerfilado.Fill(dtConsumoPerfilado)

                ' The six totals are passed in order, followed by six zeros, the tariff, both
                ' dates, the tariff name, -1, the calendar code and False.
                dtPerfilada = PerfiladoTarificador.PerfilarFactura(Cliente, PerfiladoTarificador.ObtenerAgregacionPassPool(DtFecha.Rows(0).Item("NombreTarifa")), dtConsumoPerfilado.Rows(0)("TOTCONSUMOP1"), dtConsumoPerfilado.Rows(0)("TOTCONSUMOP2"), dtConsumoPerfilado.Rows(0)("TOTCONSUMOP3"), dtConsumoPerfilado.Rows(0)("TOTCONSUMOP4"), dtConsumoPerfilado.Rows(0)("TOTCONSUMOP5"), dtConsumoPerfilado.Rows(0)("TOTCONSUMOP6"), 0, 0, 0, 0, 0, 0, DtFecha.Rows(0).Item("Tarifa"), DesdeLectu, HastaLectu, DtFecha.Rows(0).Item("NombreTarifa"), -1, Calendario, False)

                ' A failed profile stops the calculation with a message, leaving Importe
                ' untouched.
                If dtPerfilada Is Nothing Then
                    MessageBox.Show("Se produjo algún error durante el perfilado de los consumos, no se puede calcular la liquidación", "Welnerio")
                    Exit Sub
                End If

                dtPerfilada.TableName = "ConsumoPerfilado"
                ds.Tables.Add(dtPerfilada)
            Else

                ' CURVA "S" replaces profiled consumption with the telemetered curve, whose hour
                ' columns use the "Hora" prefix.
                If Not IsDBNull(DtTipoTarifa.Rows(0).Item("CURVA")) AndAlso DtTipoTarifa.Rows(0).Item("CURVA").ToString.ToUpper = "S" Then

                    ' Si la empresa tiene CURVA, sustituimos Consumo por la Curva
                    dtPerfilada = Curvas(DesdeLectu, HastaLectu, Cliente)
                    ' The returned table is renamed so that the steps below find it under the
                    ' common consumption name.
                    dtPerfilada.TableName = "ConsumoPerfilado"
                    ds.Tables.Add(dtPerfilada)
                    PerfiladoTabla = "Hora"

                Else

                    ' PERFILADO "S" reads stored individual profiles keyed by a reading code.
                    ' Example: customer 1234, year 2021, period 3 gives FACTURA 'LEC-1234-2021-3'.
                    ' Without CURVA or PERFILADO, no ConsumoPerfilado table is added.
                    If Not IsDBNull(DtTipoTarifa.Rows(0).Item("PERFILADO")) AndAlso DtTipoTarifa.Rows(0).Item("PERFILADO").ToString.ToUpper = "S" Then

                        PerfiladoTabla = "ConsumoH"
                        cmdConsumoPerfilado = New SqlClient.SqlCommand("SELECT * FROM PERFILADOFACTURASINDIVIDUAL WHERE EMPRESA=@EMPRESA AND FACTURA='LEC-" & Cliente & "-" & Año & "-" & Periodo & "' AND CLIENTE=@CLIENTE AND CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) >=@DESDE AND CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) <=@HASTA", db)
                        cmdConsumoPerfilado.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
                        cmdConsumoPerfilado.Parameters.Add("@CLIENTE", SqlDbType.Int).Value = Cliente
                        cmdConsumoPerfilado.Parameters.Add("@DESDE", SqlDbType.DateTime).Value = DesdeLectu
                        cmdConsumoPerfilado.Parameters.Add("@HASTA", SqlDbType.DateTime).Value = HastaLectu
                        DaConsumoPerfilado = New SqlClient.SqlDataAdapter(cmdConsumoPerfilado)

                        DaConsumoPerfilado.Fill(ds, "ConsumoPerfilado")
                    End If

                End If
            End If
            ' Name of the consumption table used for costs; elevation appends "BC" so that costs
            ' use the elevated consumption.
            Dim TablaRemuneraciones As String = "ConsumoPerfilado"

            If calculaEBC Then
                TablaRemuneraciones &= "BC"
                ds.Tables.Add(TablaRemuneraciones)
                ds.Tables(TablaRemuneraciones).Columns.Add("Fecha", Type.GetType("System.DateTime"))
                For i = 1 To 25
                    ds.Tables(TablaRemuneraciones).Columns.Add("Hora" & i, Type.GetType("System.Double"))
                Next
                For Fila = 0 To ds.Tables("ConsumoPerfilado").Rows.Count - 1
                    Dim drNueva As DataRow = ds.Tables(TablaRemuneraciones).NewRow
                    ' Curve rows carry a Fecha column, while profiled rows are dated from their
                    ' Dia, Mes and Año columns.
                    If DtTipoTarifa.Rows.Count = 1 AndAlso Not IsDBNull(DtTipoTarifa.Rows(0).Item("CURVA")) AndAlso DtTipoTarifa.Rows(0).Item("CURVA").ToString.ToUpper = "S" Then
                        drNueva("Fecha") = ds.Tables("ConsumoPerfilado").Rows(Fila).Item("Fecha")
                    Else
                        drNueva("Fecha") = DateTime.Parse(ds.Tables("ConsumoPerfilado").Rows(Fila).Item("Dia") & "/" & ds.Tables("ConsumoPerfilado").Rows(Fila).Item("Mes") & "/" & ds.Tables("ConsumoPerfilado").Rows(Fila).Item("Año"))
                    End If

                    Dim Horas As Integer = 24
                    If DateTime.Parse(drNueva("Fecha")).Month = 10 AndAlso DateTime.Parse(drNueva("Fecha")).DayOfWeek = 0 AndAlso DateTime.Parse(drNueva("Fecha")).Day > 24 Then
                        Horas = 25
                    End If
                    For uncont = 1 To Horas
                        ' TotalElevacion row Fila is paired with consumption row Fila, so both
                        ' tables need the same days in the same order.
                        If ds.Tables("TotalElevacion").Rows(Fila).Item("Hora" & uncont) Is DBNull.Value Then ds.Tables("TotalElevacion").Rows(Fila).Item("Hora" & uncont) = 0
                        ' The profiler path leaves the prefix empty, and its columns are read as
                        ' "ConsumoH".
                        If PerfiladoTabla = "" Then PerfiladoTabla = "ConsumoH"
                        If ds.Tables("ConsumoPerfilado").Rows(Fila).Item(PerfiladoTabla & uncont) Is DBNull.Value Then ds.Tables("ConsumoPerfilado").Rows(Fila).Item(PerfiladoTabla & uncont) = 0
                        ' Elevation is a percentage added to consumption. Example: consumption 200
                        ' with elevation 5.4 gives 200 + 5.4 × 200 / 100 = 210.8.
                        drNueva("Hora" & uncont) = ds.Tables("ConsumoPerfilado").Rows(Fila).Item(PerfiladoTabla & uncont) + ((ds.Tables("TotalElevacion").Rows(Fila).Item("Hora" & uncont) * ds.Tables("ConsumoPerfilado").Rows(Fila).Item(PerfiladoTabla & uncont)) / 100)
                    Next
                    ds.Tables(TablaRemuneraciones).Rows.Add(drNueva)


                Next
            End If
            ' Index of the CMF table, which is 0 given how ds was filled, so the loop below
            ' processes only CMF.
            Dim indice As Integer = -1
            For Contador = 0 To ds.Tables.Count - 1
                If ds.Tables(Contador).TableName = "CMF" Then
                    indice = Contador
                    Exit For
                End If
            Next

            ' Keeps the consumption table name, because TablaRemuneraciones is switched per
            ' concept inside the loop.
            Dim TipoFacturaKVD As String = TablaRemuneraciones
            For fila As Integer = 0 To indice
                ' Para todos los operadores, mirar si existe tabla Tabla + "CMF_SINPOR"
                ' Si existe, calcularla, si no, no hacer nada porque las tablas CMF_SINPOR contienen todas las CMF
                Dim TableName As String
                TableName = ds.Tables(fila).TableName
                Dim NombreConcepto As String = TableName
                ' Tables named with a "%_" prefix are costed under the name without it.
                If TableName.Substring(0, 2) = "%_" Then
                    NombreConcepto = TableName.Substring(2)  ' Los eliminamos de los excels con %_BCE%
                End If
                ' CMF_SINPOR tables are skipped; every other table up to the CMF index gets a cost
                ' table.
                If TableName <> "CMF_SINPOR" Then
                    Dim ConcN As String = "Coste - " & NombreConcepto
                    ' The cost table is named "Coste - " plus the concept, with "_1" or "_2" added
                    ' when that name already exists.
                    If ds.Tables(ConcN) Is Nothing Then
                        ds.Tables.Add(ConcN)
                    Else
                        If ds.Tables(ConcN & "_1") Is Nothing Then
                            ds.Tables.Add(ConcN & "_1")
                            ConcN &= "_1"
                        Else
                            If ds.Tables(ConcN & "_2") Is Nothing Then
                                ds.Tables.Add(ConcN & "_2")
                                ConcN &= "_2"
                            End If
                        End If
                    End If

                    ds.Tables(ConcN).Columns.Add("Fecha", Type.GetType("System.DateTime"))
                    For i = 1 To 25
                        ds.Tables(ConcN).Columns.Add("Hora" & i, Type.GetType("System.Double"))
                    Next
                    Dim dv As DataView = Nothing
                    ' Concepts containing DSV read consumption from DesvioCalculado when
                    ' TIPODESVIOS is "S" or "A"; everything else uses the consumption table kept
                    ' in TipoFacturaKVD.
                    If DtTipoTarifa.Rows.Count <> 0 AndAlso ((TableName.ToUpper.ToUpper.IndexOf("DSV") <> -1) And (DtTipoTarifa.Rows(0).Item("TIPODESVIOS") = "S" OrElse DtTipoTarifa.Rows(0).Item("TIPODESVIOS") = "A")) Then
                        TablaRemuneraciones = "DesvioCalculado"
                    Else
                        TablaRemuneraciones = TipoFacturaKVD
                    End If

                    For TipoConsumoRemuneraciones = 0 To ds.Tables("CostesFinales").Rows.Count - 1
                        ' The elevated table is built with "Hora" columns, so the prefix switches
                        ' whenever it is the source.
                        If TablaRemuneraciones = "ConsumoPerfiladoBC" Then PerfiladoTabla = "Hora"
                        Dim dr As DataRow = ds.Tables(ConcN).NewRow
                        dr("Fecha") = ds.Tables("CostesFinales").Rows(TipoConsumoRemuneraciones).Item("Fecha")
                        ' The filter picks the price row whose date matches the CostesFinales row
                        ' being costed.
                        dv = New DataView(ds.Tables(ds.Tables(fila).TableName))
                        dv.RowFilter = "Fecha='" & ds.Tables("CostesFinales").Rows(TipoConsumoRemuneraciones).Item("Fecha") & "'"
                        Dim Horas As Integer = 24
                        If DateTime.Parse(dr("Fecha")).Month = 10 AndAlso DateTime.Parse(dr("Fecha")).DayOfWeek = 0 AndAlso DateTime.Parse(dr("Fecha")).Day > 24 Then
                            Horas = 25
                        End If

                        For unaHora = 1 To Horas
                            Dim Temp As Double = 0
                            If dv.ToTable.Rows.Count <> 0 Then
                                If dv.ToTable.Rows(0).Item("hora" & unaHora) Is DBNull.Value Then
                                    Temp = 0
                                Else
                                    Temp = dv.ToTable.Rows(0).Item("hora" & unaHora)
                                End If
                            End If
                            ' When the consumption table has fewer days than CostesFinales, the
                            ' remaining days cost 0 instead of failing on a missing row.
                            If ds.Tables(TablaRemuneraciones).Rows.Count > TipoConsumoRemuneraciones Then
                                ' Cost equals consumption times price divided by 1000. Example:
                                ' 210.8 at a price of 50 gives 10.54.
                                dr("Hora" & unaHora) = (ds.Tables(TablaRemuneraciones).Rows(TipoConsumoRemuneraciones).Item(PerfiladoTabla & unaHora) * Temp) / 1000
                            Else
                                dr("Hora" & unaHora) = 0
                            End If
                        Next
                        ds.Tables(ConcN).Rows.Add(dr)
                    Next

                End If
            Next

            ' en base a esto vamos a calcular las remuneraciones para cada tipo de energia de cada uno de los periodos de riesgo
            Dim ConsumoConduccion As String = TablaRemuneraciones

            ' Coste - Remuneracion holds, per hour, the remuneration charge on the consumption
            ' chosen below.
            ds.Tables.Add("Coste - Remuneracion")
            ds.Tables("Coste - Remuneracion").Columns.Add("Fecha", Type.GetType("System.DateTime"))
            For i = 1 To 25
                ds.Tables("Coste - Remuneracion").Columns.Add("Hora" & i, Type.GetType("System.Double"))
            Next

            ' Cálculo de los sumas de remuneraciones 
            For Fila = 0 To ds.Tables("CostesFinales").Rows.Count - 1
                Dim drNueva As DataRow = ds.Tables("Coste - Remuneracion").NewRow
                drNueva("Fecha") = ds.Tables("CostesFinales").Rows(Fila).Item("Fecha")
                Dim Horas As Integer = 24
                If DateTime.Parse(drNueva("Fecha")).Month = 10 AndAlso DateTime.Parse(drNueva("Fecha")).DayOfWeek = 0 AndAlso DateTime.Parse(drNueva("Fecha")).Day > 24 Then
                    Horas = 25
                End If
                For uncont = 1 To Horas

                    ' OrigenConsumoRem "P" switches the consumption source to EnergiaProgramada,
                    ' or EnergiaProgramadaBC when elevation is on; otherwise the table kept from
                    ' the cost loop stays.
                    If DtTipoTarifa.Rows.Count = 1 AndAlso DtTipoTarifa.Rows(0).Item("OrigenConsumoRem").ToString.ToUpper = "P" Then
                        If DtTipoTarifa.Rows(0).Item("ElevadoBarras").ToString.ToUpper = "S" Then
                            TablaRemuneraciones = "EnergiaProgramadaBC"
                        Else
                            TablaRemuneraciones = "EnergiaProgramada"
                        End If
                    Else
                        TablaRemuneraciones = TablaRemuneraciones
                    End If

                    ' Antes de hora, la tabla debería existir
                    If ds.Tables(TablaRemuneraciones).Rows.Count > Fila Then
                        If TablaRemuneraciones = "ConsumoPerfiladoBC" Then PerfiladoTabla = "Hora"
                        ' Example with "A" or no settings: OM 0.1 and OS 0.2 on a consumption of
                        ' 210.8 give (0.1 + 0.2) × 210.8 / 1000 = 0.06324. "S" charges OS alone
                        ' and every other setting OM alone.
                        If DtTipoTarifa.Rows.Count = 0 OrElse DtTipoTarifa.Rows(0).Item("RemuneracionesOperadores").ToString.ToUpper = "A" Then
                            drNueva("Hora" & uncont) = ((ds.Tables("RemuneracionOM").Rows(Fila).Item("Hora" & uncont) + ds.Tables("RemuneracionOS").Rows(Fila).Item("Hora" & uncont)) * ds.Tables(TablaRemuneraciones).Rows(Fila).Item(PerfiladoTabla & uncont)) / 1000
                        Else
                            If DtTipoTarifa.Rows(0).Item("RemuneracionesOperadores").ToString.ToUpper = "S" Then
                                drNueva("Hora" & uncont) = (ds.Tables("RemuneracionOS").Rows(Fila).Item("Hora" & uncont) * ds.Tables(TablaRemuneraciones).Rows(Fila).Item(PerfiladoTabla & uncont)) / 1000
                            Else
                                drNueva("Hora" & uncont) = (ds.Tables("RemuneracionOM").Rows(Fila).Item("Hora" & uncont) * ds.Tables(TablaRemuneraciones).Rows(Fila).Item(PerfiladoTabla & uncont)) / 1000
                            End If
                        End If
                    Else
                        drNueva("Hora" & uncont) = 0
                    End If

                Next
                ds.Tables("Coste - Remuneracion").Rows.Add(drNueva)
            Next
            ' Restores the table name saved before the remuneration loop.
            TablaRemuneraciones = ConsumoConduccion

            ' Liquidacion sums, per day and hour, every cost table added from the first "Coste - "
            ' table onward.
            ds.Tables.Add("Liquidacion")
            ds.Tables("Liquidacion").Columns.Add("Fecha", Type.GetType("System.DateTime"))
            For i = 1 To 25
                ds.Tables("Liquidacion").Columns.Add("Hora" & i, Type.GetType("System.Double"))
            Next
            ' Table order in ds decides the range: the first name longer than eight characters
            ' that starts with "Coste - " opens it; if none matches, the range starts at table 0.
            Dim indiceDesde As Integer = 0
            For Contador = 0 To ds.Tables.Count - 1
                If ds.Tables(Contador).TableName.Length > 8 AndAlso ds.Tables(Contador).TableName.Substring(0, 8) = "Coste - " Then
                    indiceDesde = Contador
                    Exit For
                End If
            Next
            ' The range ends at the last table, so every table added after the first cost table,
            ' Liquidacion included, is scanned.
            Dim indiceHasta As Integer = ds.Tables.Count - 1
            For Fila = 0 To ds.Tables("CostesFinales").Rows.Count - 1
                Dim drNueva As DataRow = ds.Tables("Liquidacion").NewRow
                drNueva("Fecha") = ds.Tables("CostesFinales").Rows(Fila).Item("Fecha")
                Dim Horas As Integer = 24
                If DateTime.Parse(drNueva("Fecha")).Month = 10 AndAlso DateTime.Parse(drNueva("Fecha")).DayOfWeek = 0 AndAlso DateTime.Parse(drNueva("Fecha")).Day > 24 Then
                    Horas = 25
                End If

                For uncont = 1 To Horas
                    drNueva("Hora" & uncont) = 0
                    For indiceColumnas = indiceDesde To indiceHasta
                        Dim dv As New DataView(ds.Tables(indiceColumnas))
                        ' A table adds to the hour only when exactly one of its rows has that
                        ' date; none or several matches add nothing.
                        dv.RowFilter = "Fecha='" & Format(DateTime.Parse(drNueva("Fecha")), "dd/MM/yyyy") & "'"
                        If dv.ToTable.Rows.Count = 1 Then
                            drNueva("Hora" & uncont) += dv.ToTable.Rows(0).Item("Hora" & uncont)
                        End If
                    Next
                Next
                ds.Tables("Liquidacion").Rows.Add(drNueva)
            Next

            ' Sums all 25 hours of every liquidation day, skipping nulls; a 24-hour day's Hora25
            ' column stays null.
            Importe = 0
            For indiceColumnas = 0 To ds.Tables("Liquidacion").Rows.Count - 1
                For uncont = 1 To 25
                    If Not ds.Tables("Liquidacion").Rows(indiceColumnas).Item("Hora" & uncont) Is DBNull.Value Then
                        Importe += ds.Tables("Liquidacion").Rows(indiceColumnas).Item("Hora" & uncont)
                    End If
                Next
            Next
        Catch ex As Exception
            ' The error is appended to the shared log text together with ra, ta and ha, and the
            ' method returns normally.
            logErroresExportaLiqui &= "Error exportando la liquidación automáticamente: " & ra & ", " & ta & ", " & ha & " " & ex.Message & vbCrLf
        End Try
    End Sub


    ''' <summary>
    ''' Builds a day-by-hour consumption table for a customer from telemetered readings, returning
    ''' Nothing when an exception is caught after showing its message.
    ''' </summary>
    Public Function Curvas(ByVal desde As DateTime, ByVal Hasta As DateTime, ByVal Cliente As String) As DataTable
        Dim dtdevolver As DataTable = Nothing
        Try
            Dim tele As String = ""
            ' Readings whose TELEMEDIDA is 'XML' are left out.
            tele = " AND TELEMEDIDA <> 'XML' "
            ' Takes readings from 01:00 of the first day through 00:00 of the day after Hasta,
            ' keeping the largest ACTIVAEINC per timestamp. FECHA is the dd/MM/yyyy text and HORA
            ' the two-digit hour.
            Dim Sql As String = "SELECT CONVERT(NVARCHAR(10),FECHAMED,103) AS FECHA,CONVERT(NVARCHAR(2),FECHAMED,108) AS HORA, MAX(ACTIVAEINC) AS CONSUMO FROM TCURVAS WHERE EMPRESA=@EMPRESA" &
                                tele &
                                " AND CLIENTE=@CLIENTE AND FECHAMED >= '" & Format(desde, "dd/MM/yyyy") & " 01:00' AND FECHAMED <='" & Format(Hasta.AddDays(1), "dd/MM/yyyy") & " 00:00' " &
                                " GROUP BY FECHAMED ORDER BY FECHAMED"

            Dim cmd = New SqlClient.SqlCommand(Sql, dbTM)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@CLIENTE", SqlDbType.VarChar).Value = If(Cliente, "")
            Dim DtCurvas = New DataTable
            Dim DaCurvas = New SqlClient.SqlDataAdapter(cmd)
            DaCurvas.Fill(DtCurvas)

            dtdevolver = New DataTable

            dtdevolver.Columns.Add("Fecha", Type.GetType("System.DateTime"))
            For Numero = 1 To 25
                ' Hour columns are Int64, so consumption values are stored as whole numbers.
                dtdevolver.Columns.Add("Hora" & Numero, Type.GetType("System.Int64"))
            Next
            ' Sentinel date that no reading matches, so the first reading after hour 0 opens a new
            ' row.
            Dim FechaAnterior As Date = CDate("01/01/1900")
            Dim newrow As DataRow = Nothing
            For cont = 0 To DtCurvas.Rows.Count - 1
                ' A new day starts only when the date changes and the hour is above 0. Example:
                ' 05/03 23:00 followed by 06/03 00:00 keeps the 00:00 reading in the 05/03 row,
                ' where hour 0 is stored as Hora24.
                If FechaAnterior <> DtCurvas.Rows(cont).Item("Fecha") AndAlso Integer.Parse(DtCurvas.Rows(cont).Item("Hora")) > 0 Then
                    FechaAnterior = CDate(DtCurvas.Rows(cont).Item("Fecha"))
                    If newrow IsNot Nothing Then dtdevolver.Rows.Add(newrow)
                    newrow = Nothing
                    newrow = dtdevolver.NewRow
                    For NumeroHora = 1 To 25
                        newrow("Hora" & NumeroHora) = 0
                    Next
                    newrow("Fecha") = DtCurvas.Rows(cont).Item("Fecha")
                End If
                If newrow IsNot Nothing Then
                    Dim HoraTemp As Integer = Integer.Parse(DtCurvas.Rows(cont).Item("hora"))
                    ' Hour 0 is the end of the previous day, which becomes column Hora24.
                    If HoraTemp = 0 Then HoraTemp = 24
                    newrow("Hora" & HoraTemp) += DtCurvas.Rows(cont).Item("Consumo")
                End If
            Next
            ' The last day is still pending after the loop and is added here.
            If newrow IsNot Nothing Then dtdevolver.Rows.Add(newrow)

            dtdevolver.Columns.Add("Total", Type.GetType("System.Int64"))
            For filas = 0 To dtdevolver.Rows.Count - 1
                Dim total As Long = 0
                For Numerofila = 1 To 25
                    ' Columns 1 to 25 are Hora1 to Hora25, because column 0 is Fecha.
                    total += dtdevolver.Rows(filas).Item(Numerofila)
                Next
                dtdevolver.Rows(filas).Item("Total") = total
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

        Return dtdevolver
    End Function


    ''' <summary>
    ''' For each code, reads the price table named after it, multiplies each hour by the elevated
    ''' consumption and divides by 1000 into "Costes - " plus the code. It then adds Coste -
    ''' RemOSOM, the OM plus OS remuneration on the same consumption; errors are shown in a message
    ''' box.
    ''' </summary>
    Private Sub calculaCostePorConcepto(ByVal conceptos() As String)
        Try

            For cont = 0 To conceptos.Count - 1
                Dim ConcN As String = "Costes - " & conceptos(cont)
                ds.Tables.Add(ConcN)
                ds.Tables(ConcN).Columns.Add("Fecha", Type.GetType("System.DateTime"))
                For i = 1 To 25
                    ds.Tables(ConcN).Columns.Add("Hora" & i, Type.GetType("System.Double"))
                Next
                Dim dv As DataView = Nothing

                For fila = 0 To ds.Tables("CostesFinales").Rows.Count - 1
                    Dim dr As DataRow = ds.Tables(ConcN).NewRow

                    dr("Fecha") = ds.Tables("CostesFinales").Rows(fila).Item("Fecha")
                    ' Price rows come from a table named exactly as the code, filtered to the
                    ' CostesFinales date.
                    dv = New DataView(ds.Tables(conceptos(cont)))
                    dv.RowFilter = "Fecha='" & ds.Tables("CostesFinales").Rows(fila).Item("Fecha") & "'"
                    Dim Horas As Integer = 24
                    If DateTime.Parse(dr("Fecha")).Month = 10 AndAlso DateTime.Parse(dr("Fecha")).DayOfWeek = 0 AndAlso DateTime.Parse(dr("Fecha")).Day > 24 Then
                        Horas = 25
                    End If
                    For uncont = 1 To Horas
                        Dim Resultado As Double = 0
                        If dv.ToTable.Rows.Count <> 0 Then Resultado = dv.ToTable.Rows(0).Item("hora" & uncont)
                        ' Cost rows pair with ConsumoPerfiladoBC by row position, using its
                        ' "ConsumoH" columns.
                        dr("Hora" & uncont) = (ds.Tables("ConsumoPerfiladoBC").Rows(fila).Item("ConsumoH" & uncont) * Resultado) / 1000
                    Next
                    ds.Tables(ConcN).Rows.Add(dr)
                Next
            Next

            ' Si Barras de Central, ponemos aquí los Os+Om y Usaos X(Om+Os)
            ds.Tables.Add("Coste - RemOSOM")
            ds.Tables("Coste - RemOSOM").Columns.Add("Fecha", Type.GetType("System.DateTime"))
            For i = 1 To 25
                ds.Tables("Coste - RemOSOM").Columns.Add("Hora" & i, Type.GetType("System.Double"))
            Next
            For Fila = 0 To ds.Tables("CostesFinales").Rows.Count - 1
                Dim drNueva As DataRow = ds.Tables("Coste - RemOSOM").NewRow
                drNueva("Fecha") = ds.Tables("CostesFinales").Rows(Fila).Item("Fecha")
                Dim Horas As Integer = 24
                If DateTime.Parse(drNueva("Fecha")).Month = 10 AndAlso DateTime.Parse(drNueva("Fecha")).DayOfWeek = 0 AndAlso DateTime.Parse(drNueva("Fecha")).Day > 24 Then
                    Horas = 25
                End If
                For uncont = 1 To Horas
                    ' Example: OM 0.1 and OS 0.2 on a consumption of 210.8 give 0.06324.
                    drNueva("Hora" & uncont) = ((ds.Tables("RemuneracionOM").Rows(Fila).Item("Hora" & uncont) + ds.Tables("RemuneracionOS").Rows(Fila).Item("Hora" & uncont)) * ds.Tables("ConsumoPerfiladoBC").Rows(Fila).Item("ConsumoH" & uncont)) / 1000
                Next
                ds.Tables("Coste - RemOSOM").Rows.Add(drNueva)
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try


    End Sub

    ''' <summary>
    ''' Builds Liquidacion directly from CostesFinales, RemuneracionOS, RemuneracionOM and
    ''' ConsumoPerfiladoBC in the class-level ds, pairing rows by position; errors are shown in a
    ''' message box.
    ''' </summary>
    Private Sub CalculaLiquidacion()
        Try

            ds.Tables.Add("Liquidacion")
            ds.Tables("Liquidacion").Columns.Add("Fecha", Type.GetType("System.DateTime"))
            For i = 1 To 25
                ds.Tables("Liquidacion").Columns.Add("Hora" & i, Type.GetType("System.Double"))
            Next

            ' Cálculo de los sumas de remuneraciones 
            For Fila = 0 To ds.Tables("CostesFinales").Rows.Count - 1
                Dim drNueva As DataRow = ds.Tables("Liquidacion").NewRow
                drNueva("Fecha") = ds.Tables("CostesFinales").Rows(Fila).Item("Fecha")
                Dim Horas As Integer = 24
                If DateTime.Parse(drNueva("Fecha")).Month = 10 AndAlso DateTime.Parse(drNueva("Fecha")).DayOfWeek = 0 AndAlso DateTime.Parse(drNueva("Fecha")).Day > 24 Then
                    Horas = 25
                End If
                For uncont = 1 To Horas
                    ' Example: price 50, OS 0.2, OM 0.1 and consumption 210.8 give 10.54 + 0.06324
                    ' = 10.60324.
                    drNueva("Hora" & uncont) = ((ds.Tables("CostesFinales").Rows(Fila).Item("Hora" & uncont) * ds.Tables("ConsumoPerfiladoBC").Rows(Fila).Item("ConsumoH" & uncont)) / 1000) + ((ds.Tables("RemuneracionOS").Rows(Fila).Item("Hora" & uncont) + ds.Tables("RemuneracionOM").Rows(Fila).Item("Hora" & uncont)) * ds.Tables("ConsumoPerfiladoBC").Rows(Fila).Item("ConsumoH" & uncont)) / 1000
                Next
                ds.Tables("Liquidacion").Rows.Add(drNueva)
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class
