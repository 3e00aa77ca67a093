' Builds one of three monthly energy-consumption summaries for the current company and shows it in
' one of three grids, chosen by the option passed in. Each branch runs parameterised SQL against
' the shared connection `db`, using the year text box and the month combo. The tariff and client
' branches also load the hourly calendar for the chosen calendar and month. They map each of the
' 25 hourly consumption columns to a period 1–6 and total the energy per period into a new
' DataTable that is bound to the grid. The hours branch binds the per-day, per-aggregation hourly
' sums directly. The view `dv`, which is not declared here, is reassigned by every branch and ends
' up holding the bound result.
Imports System.ComponentModel
Imports System.Data.SqlClient
Partial Public Class frmConsutalFacturasMLPerfiladasNuevo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' OpcionElegida selects the branch: 1 totals by tariff, 2 totals by client and aggregation,
    ''' and 3 lists hourly sums by day. Any other value changes nothing. The branches toggle
    ''' visibility of gridTarifa, gridClientes, grid and lblHoras so that only the matching grid is
    ''' shown.
    ''' </summary>
    Private Sub MostrarDatosSeleccionados(ByVal OpcionElegida As Integer)
        ' Any runtime error jumps to the handler at the end, which then resumes at the statement
        ' after the one that failed. A bad input therefore does not stop the method; the remaining
        ' steps run with whatever data exists.
        On Error GoTo GestionarErrores

        ' The calendar number is the combo position plus one, so the second item (index 1) gives
        ' "2". It is kept as a String and converted when assigned to the Int parameter below.
        Dim Calendario As String = cmbCalendario.SelectedIndex + 1

        If OpcionElegida = 1 Then ' Seleccionado nivel de tarifas
            gridTarifa.Visible = True
            grid.Visible = False
            gridClientes.Visible = False
            lblHoras.Visible = False

            ' One row per day and tariff for the month. ISNULL turns missing hourly values into 0
            ' before summing, so every CC_Activa1..25 column is numeric. Total is the sum of all
            ' 25.
            Dim sql As String = "SELECT DIA,MES,AÑO, codigotarifa,tarifa, " & _
                              "       SUM(ISNULL(CONSUMOH1,0))  AS CC_Activa1, SUM(ISNULL(CONSUMOH2,0))  AS CC_Activa2, SUM(ISNULL(CONSUMOH3,0))  AS CC_Activa3, SUM(ISNULL(CONSUMOH4,0))  AS CC_Activa4, SUM(ISNULL(CONSUMOH5,0))  AS CC_Activa5, SUM(ISNULL(CONSUMOH6,0))  AS CC_Activa6, SUM(ISNULL(CONSUMOH7,0))  AS CC_Activa7, SUM(ISNULL(CONSUMOH8,0))  AS CC_Activa8, SUM(ISNULL(CONSUMOH9,0))  AS CC_Activa9, SUM(ISNULL(CONSUMOH10,0)) AS CC_Activa10, SUM(ISNULL(CONSUMOH11,0)) AS CC_Activa11, SUM(ISNULL(CONSUMOH12,0)) AS CC_Activa12, SUM(ISNULL(CONSUMOH13,0)) AS CC_Activa13, SUM(ISNULL(CONSUMOH14,0)) AS CC_Activa14, SUM(ISNULL(CONSUMOH15,0)) AS CC_Activa15, SUM(ISNULL(CONSUMOH16,0)) AS CC_Activa16, SUM(ISNULL(CONSUMOH17,0)) AS CC_Activa17, SUM(ISNULL(CONSUMOH18,0)) AS CC_Activa18, SUM(ISNULL(CONSUMOH19,0)) AS CC_Activa19, SUM(ISNULL(CONSUMOH20,0)) AS CC_Activa20, SUM(ISNULL(CONSUMOH21,0)) AS CC_Activa21, SUM(ISNULL(CONSUMOH22,0)) AS CC_Activa22, SUM(ISNULL(CONSUMOH23,0)) AS CC_Activa23, SUM(ISNULL(CONSUMOH24,0)) AS CC_Activa24, SUM(ISNULL(CONSUMOH25,0)) AS CC_Activa25, " & _
                              "       SUM(ISNULL(CONSUMOH1 ,0))+SUM(ISNULL(CONSUMOH2 ,0))+SUM(ISNULL(CONSUMOH3 ,0))+SUM(ISNULL(CONSUMOH4,0))+SUM(ISNULL(CONSUMOH5 ,0))+ SUM(ISNULL(CONSUMOH6 ,0))+SUM(ISNULL(CONSUMOH7 ,0))+SUM(ISNULL(CONSUMOH8 ,0))+SUM(ISNULL(CONSUMOH9,0))+SUM(ISNULL(CONSUMOH10,0))+  SUM(ISNULL(CONSUMOH11,0))+SUM(ISNULL(CONSUMOH12,0))+SUM(ISNULL(CONSUMOH13,0))+SUM(ISNULL(CONSUMOH14,0))+SUM(ISNULL(CONSUMOH15,0))+ SUM(ISNULL(CONSUMOH16,0))+SUM(ISNULL(CONSUMOH17,0))+SUM(ISNULL(CONSUMOH18,0))+SUM(ISNULL(CONSUMOH19,0))+SUM(ISNULL(CONSUMOH20,0))+ SUM(ISNULL(CONSUMOH21,0))+SUM(ISNULL(CONSUMOH22,0))+SUM(ISNULL(CONSUMOH23,0))+SUM(ISNULL(CONSUMOH24,0))+SUM(ISNULL(CONSUMOH25,0)) AS Total " & _
                              "FROM PERFILADOFACTURASDistribuidora " & _
                              "WHERE EMPRESA=@EMPRESA AND AÑO=@AÑO AND MES=@MES " & _
                              "group by dia,MES,AÑO, codigotarifa, tarifa " & _
                              "order by tarifa, dia "
            Dim cmd As New SqlCommand(sql, db)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            ' Integer.Parse throws on empty or non-numeric text, which sends control to the error
            ' handler.
            cmd.Parameters.Add("@AÑO", SqlDbType.Int).Value = Integer.Parse(txtAño.Text)
            cmd.Parameters.Add("@MES", SqlDbType.Int).Value = Integer.Parse(cmbMes.Text)
            Dim dA As New SqlDataAdapter
            dA.SelectCommand = cmd
            Dim dt As New DataTable
            dA.Fill(dt)
            ' The consumption rows are kept in `dv` so that they can be filtered per tariff in the
            ' loop below.
            dv = New DataView(dt)

            ' The calendar rows for the month give, for each day and tariff, the period number of
            ' each of the 25 hours in columns Hora1..Hora25. DIA/MES/AÑO are rebuilt into a date
            ' with style 103 (dd/mm/yyyy) so that they can be compared against the range
            ' parameters.
            sql = "SELECT * FROM CALENDARIOHORAS " & _
                  " WHERE EMPRESA=@EMPRESA " & _
                  "     AND CALENDARIO=@CALENDARIO and CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) >= @FECHAINICIO " & _
                  "         and CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) <= @FECHAFIN " & _
                  "ORDER BY AÑO, MES, DIA"
            Dim cmd2 As New SqlCommand(sql, db)
            cmd2.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            cmd2.Parameters.Add("@CALENDARIO", SqlDbType.Int).Value = Calendario
            ' The range covers the whole month. With a day-first culture, month 2 and year 2020
            ' parse to 1 Feb 2020, and the next line gives 1 Mar minus one day, which is 29 Feb
            ' 2020. Date.Parse and Format both follow the current culture.
            cmd2.Parameters.Add("@FECHAINICIO", SqlDbType.DateTime).Value = Format(Date.Parse("01/" & cmbMes.Text & "/" & txtAño.Text), "dd/MM/yyyy")
            cmd2.Parameters.Add("@FECHAFIN", SqlDbType.DateTime).Value = Format(Date.Parse("01/" & cmbMes.Text & "/" & txtAño.Text).AddMonths(1).AddDays(-1), "dd/MM/yyyy")
            Dim dA2 As New SqlDataAdapter
            dA2.SelectCommand = cmd2
            Dim dt2 As New DataTable
            dA2.Fill(dt2)
            ' Result table: one row per tariff, with the energy summed into periods P1 to P6.
            Dim dtHorarios As New DataTable
            dtHorarios.Columns.Add("CodigoTarifa", Type.GetType("System.Int32"))
            dtHorarios.Columns.Add("Tarifa", Type.GetType("System.String"))
            For t = 1 To 6
                dtHorarios.Columns.Add("P" & t, Type.GetType("System.Double"))
            Next
            Dim dv2 As New DataView(dt2)


            ' These are the distinct tariff values in the calendar for the whole company, with no
            ' calendar or date filter. Each one drives one pass of the loop below.
            Dim cmdTodos As New SqlCommand("SELECT DISTINCT TARIFA FROM CALENDARIOHORAS WHERE EMPRESA=@EMPRESA", db)
            cmdTodos.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            Dim daTodos As New SqlDataAdapter(cmdTodos)
            Dim dtTodos As New DataTable
            daTodos.Fill(dtTodos)

            For i = 0 To dtTodos.Rows.Count - 1
                Dim ActivaP1, ActivaP2, ActivaP3, ActivaP4, ActivaP5, ActivaP6 As Double
                ActivaP1 = 0 : ActivaP2 = 0 : ActivaP3 = 0 : ActivaP4 = 0 : ActivaP5 = 0 : ActivaP6 = 0
                ' Both views are filtered on the same tariff value. The calendar matches on Tarifa
                ' and the consumption matches on CODIGOTARIFA. The value is concatenated unquoted,
                ' so it is compared as a number.
                dv2.RowFilter = "Tarifa=" & dtTodos.Rows(i)("TARIFA")
                dv.RowFilter = "CODIGOTARIFA=" & dtTodos.Rows(i)("TARIFA") & ""
                ' A tariff with no consumption in the month adds no row to the result.
                If dv.ToTable.Rows.Count = 0 Then
                    Continue For
                End If

                ' Each calendar day of this tariff adds its per-period energy to the tariff
                ' totals.
                For Each row In dv2.ToTable.Rows
                    Dim P1, P2, P3, P4, P5, P6 As Double
                    P1 = 0 : P2 = 0 : P3 = 0 : P4 = 0 : P5 = 0 : P6 = 0
                    If dv.ToTable.Rows.Count = 0 Then
                        'este dia no se perfilo
                    Else
                        ' For each hour h, the calendar value Hora h (1–6) selects which period
                        ' receives CC_Activa h from the first filtered consumption row. Values
                        ' outside 1–6 add nothing. For example, if Hora5 = 2 and CC_Activa5 = 120,
                        ' P2 grows by 120.
                        For h = 1 To 25
                            Select Case row.Item("Hora" & h)
                                Case 1
                                    P1 += dv.ToTable.Rows(0)("CC_Activa" & h)
                                Case 2
                                    P2 += dv.ToTable.Rows(0)("CC_Activa" & h)
                                Case 3
                                    P3 += dv.ToTable.Rows(0)("CC_Activa" & h)
                                Case 4
                                    P4 += dv.ToTable.Rows(0)("CC_Activa" & h)
                                Case 5
                                    P5 += dv.ToTable.Rows(0)("CC_Activa" & h)
                                Case 6
                                    P6 += dv.ToTable.Rows(0)("CC_Activa" & h)
                            End Select
                        Next
                    End If
                    ' Day totals are folded into the tariff totals. The day variables are reset to
                    ' 0 at the top of each day.
                    ActivaP1 += P1
                    ActivaP2 += P2
                    ActivaP3 += P3
                    ActivaP4 += P4
                    ActivaP5 += P5
                    ActivaP6 += P6
                Next

                ' Tariff name and code come from the first consumption row of the filtered view,
                ' which is known to exist because empty tariffs were skipped above.
                Dim dr As DataRow
                dr = dtHorarios.NewRow
                dr("Tarifa") = dv.ToTable.Rows(0)("TARIFA")
                dr("CodigoTarifa") = dv.ToTable.Rows(0)("CODIGOTARIFA")
                dr("P1") = ActivaP1
                dr("P2") = ActivaP2
                dr("P3") = ActivaP3
                dr("P4") = ActivaP4
                dr("P5") = ActivaP5
                dr("P6") = ActivaP6
                dtHorarios.Rows.Add(dr)
            Next
            ' `dv` now holds the result table sorted by tariff name, replacing the consumption
            ' view.
            dv = New DataView(dtHorarios)
            dv.Sort = "Tarifa"
            ' The grid is bound to a copy of the sorted view, so the rows keep the tariff order.
            Me.gridTarifa.SetDataBinding(dv.ToTable, "", True)
            ' Columns 0 and 1 are CodigoTarifa and Tarifa. From index 2 on are P1–P6, which get
            ' the thousands-separated integer format.
            For col = 2 To gridTarifa.Columns.Count - 1
                gridTarifa.Columns(col).NumberFormat = "##,###0"
            Next
            gridTarifa.Visible = True
            grid.Visible = False
            gridClientes.Visible = False

        ElseIf OpcionElegida = 2 Then ' Seleccionado nivel de clientes
            ' Client level: one result row per client and aggregation pair, with descriptive
            ' fields and per-period energy.
            gridTarifa.Visible = False
            gridClientes.Visible = True
            grid.Visible = False
            lblHoras.Visible = False

            Dim sql As String = "SELECT DIA,MES,AÑO, CLIENTE, codigotarifa,tarifa, " & _
                            "       SUM(ISNULL(CONSUMOH1,0))  AS CC_Activa1, SUM(ISNULL(CONSUMOH2,0))  AS CC_Activa2, SUM(ISNULL(CONSUMOH3,0))  AS CC_Activa3, SUM(ISNULL(CONSUMOH4,0))  AS CC_Activa4, SUM(ISNULL(CONSUMOH5,0))  AS CC_Activa5, SUM(ISNULL(CONSUMOH6,0))  AS CC_Activa6, SUM(ISNULL(CONSUMOH7,0))  AS CC_Activa7, SUM(ISNULL(CONSUMOH8,0))  AS CC_Activa8, SUM(ISNULL(CONSUMOH9,0))  AS CC_Activa9, SUM(ISNULL(CONSUMOH10,0)) AS CC_Activa10, SUM(ISNULL(CONSUMOH11,0)) AS CC_Activa11, SUM(ISNULL(CONSUMOH12,0)) AS CC_Activa12, SUM(ISNULL(CONSUMOH13,0)) AS CC_Activa13, SUM(ISNULL(CONSUMOH14,0)) AS CC_Activa14, SUM(ISNULL(CONSUMOH15,0)) AS CC_Activa15, SUM(ISNULL(CONSUMOH16,0)) AS CC_Activa16, SUM(ISNULL(CONSUMOH17,0)) AS CC_Activa17, SUM(ISNULL(CONSUMOH18,0)) AS CC_Activa18, SUM(ISNULL(CONSUMOH19,0)) AS CC_Activa19, SUM(ISNULL(CONSUMOH20,0)) AS CC_Activa20, SUM(ISNULL(CONSUMOH21,0)) AS CC_Activa21, SUM(ISNULL(CONSUMOH22,0)) AS CC_Activa22, SUM(ISNULL(CONSUMOH23,0)) AS CC_Activa23, SUM(ISNULL(CONSUMOH24,0)) AS CC_Activa24, SUM(ISNULL(CONSUMOH25,0)) AS CC_Activa25, " & _
                            "       SUM(ISNULL(CONSUMOH1 ,0))+SUM(ISNULL(CONSUMOH2 ,0))+SUM(ISNULL(CONSUMOH3 ,0))+SUM(ISNULL(CONSUMOH4,0))+SUM(ISNULL(CONSUMOH5 ,0))+ SUM(ISNULL(CONSUMOH6 ,0))+SUM(ISNULL(CONSUMOH7 ,0))+SUM(ISNULL(CONSUMOH8 ,0))+SUM(ISNULL(CONSUMOH9,0))+SUM(ISNULL(CONSUMOH10,0))+  SUM(ISNULL(CONSUMOH11,0))+SUM(ISNULL(CONSUMOH12,0))+SUM(ISNULL(CONSUMOH13,0))+SUM(ISNULL(CONSUMOH14,0))+SUM(ISNULL(CONSUMOH15,0))+ SUM(ISNULL(CONSUMOH16,0))+SUM(ISNULL(CONSUMOH17,0))+SUM(ISNULL(CONSUMOH18,0))+SUM(ISNULL(CONSUMOH19,0))+SUM(ISNULL(CONSUMOH20,0))+ SUM(ISNULL(CONSUMOH21,0))+SUM(ISNULL(CONSUMOH22,0))+SUM(ISNULL(CONSUMOH23,0))+SUM(ISNULL(CONSUMOH24,0))+SUM(ISNULL(CONSUMOH25,0)) AS Total " & _
                            "FROM PERFILADOFACTURASDistribuidora " & _
                            "WHERE EMPRESA=@EMPRESA AND AÑO=@AÑO AND MES=@MES " & _
                            "group by dia,MES,AÑO, Cliente, codigotarifa, tarifa " & _
                            "order by cliente "
            sql = "SELECT P.DIA, P.MES,AÑO, P.CLIENTE, P.AGREGACION, P.codigotarifa,P.tarifa, " & _
                      " 	A.CUPS, A.PCKW_AB, " & _
                      " 	SUM(ISNULL(CONSUMOH1,0))  AS CC_Activa1, SUM(ISNULL(CONSUMOH2,0))  AS CC_Activa2, SUM(ISNULL(CONSUMOH3,0))  AS CC_Activa3, SUM(ISNULL(CONSUMOH4,0))  AS CC_Activa4, " & _
                      " 	SUM(ISNULL(CONSUMOH5,0))  AS CC_Activa5, SUM(ISNULL(CONSUMOH6,0))  AS CC_Activa6, SUM(ISNULL(CONSUMOH7,0))  AS CC_Activa7, SUM(ISNULL(CONSUMOH8,0))  AS CC_Activa8, " & _
                      " 	SUM(ISNULL(CONSUMOH9,0))  AS CC_Activa9, SUM(ISNULL(CONSUMOH10,0)) AS CC_Activa10, SUM(ISNULL(CONSUMOH11,0)) AS CC_Activa11, SUM(ISNULL(CONSUMOH12,0)) AS CC_Activa12, " & _
                      " 	SUM(ISNULL(CONSUMOH13,0)) AS CC_Activa13, SUM(ISNULL(CONSUMOH14,0)) AS CC_Activa14, SUM(ISNULL(CONSUMOH15,0)) AS CC_Activa15, SUM(ISNULL(CONSUMOH16,0)) AS CC_Activa16, " & _
                      " 	SUM(ISNULL(CONSUMOH17,0)) AS CC_Activa17, SUM(ISNULL(CONSUMOH18,0)) AS CC_Activa18, SUM(ISNULL(CONSUMOH19,0)) AS CC_Activa19, SUM(ISNULL(CONSUMOH20,0)) AS CC_Activa20, " & _
                      " 	SUM(ISNULL(CONSUMOH21,0)) AS CC_Activa21, SUM(ISNULL(CONSUMOH22,0)) AS CC_Activa22, SUM(ISNULL(CONSUMOH23,0)) AS CC_Activa23, SUM(ISNULL(CONSUMOH24,0)) AS CC_Activa24, " & _
                      " 	SUM(ISNULL(CONSUMOH25,0)) AS CC_Activa25, SUM(ISNULL(CONSUMOH1 ,0))+SUM(ISNULL(CONSUMOH2 ,0))+SUM(ISNULL(CONSUMOH3 ,0))+SUM(ISNULL(CONSUMOH4,0))+SUM(ISNULL(CONSUMOH5 ,0))+ " & _
                      " 	SUM(ISNULL(CONSUMOH6 ,0))+SUM(ISNULL(CONSUMOH7 ,0))+SUM(ISNULL(CONSUMOH8 ,0))+SUM(ISNULL(CONSUMOH9,0))+SUM(ISNULL(CONSUMOH10,0))+ " & _
                      " 	SUM(ISNULL(CONSUMOH11,0))+SUM(ISNULL(CONSUMOH12,0))+SUM(ISNULL(CONSUMOH13,0))+SUM(ISNULL(CONSUMOH14,0))+SUM(ISNULL(CONSUMOH15,0))+ " & _
                      " 	SUM(ISNULL(CONSUMOH16,0))+SUM(ISNULL(CONSUMOH17,0))+SUM(ISNULL(CONSUMOH18,0))+SUM(ISNULL(CONSUMOH19,0))+SUM(ISNULL(CONSUMOH20,0))+ " & _
                      " 	SUM(ISNULL(CONSUMOH21,0))+SUM(ISNULL(CONSUMOH22,0))+SUM(ISNULL(CONSUMOH23,0))+SUM(ISNULL(CONSUMOH24,0))+SUM(ISNULL(CONSUMOH25,0)) AS Total " & _
                      "  " & _
                      "  " & _
                      "  " & _
                      "FROM PERFILADOFACTURASDistribuidora P " & _
                      "  " & _
                      "LEFT JOIN ABONADOS A " & _
                      "  	ON P.EMPRESA=A.EMPRESA " & _
                      "  	AND P.CLIENTE=A.CODABONADO " & _
                      "  " & _
                      "WHERE P.EMPRESA=@EMPRESA AND P.AÑO=@AÑO AND P.MES=@MES " & _
                      "  " & _
                      "group by P.dia, P.MES, P.AÑO, P.Cliente, P.AGREGACION, P.codigotarifa, P.tarifa, A.CUPS, A.PCKW_AB " & _
                      "  " & _
                      "order by P.cliente, P.Agregacion "
            sql = ""

            Dim cmd As New SqlCommand(sql, db)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@AÑO", SqlDbType.Int).Value = Integer.Parse(txtAño.Text)
            cmd.Parameters.Add("@MES", SqlDbType.Int).Value = Integer.Parse(cmbMes.Text)
            Dim dA As New SqlDataAdapter
            dA.SelectCommand = cmd
            Dim dt As New DataTable
            dA.Fill(dt)

            ' The distinct Cliente/Agregacion pairs of the filled table drive one pass of the
            ' client loop each. `dv` keeps all rows for filtering.
            Dim dtCliente As DataTable = dt.DefaultView.ToTable(True, "Cliente", "Agregacion")
            dv = New DataView(dt)


            ' This calendar query is identical to the tariff branch's, with the same month range
            ' and calendar number.
            sql = "SELECT * FROM CALENDARIOHORAS " & _
                  " WHERE EMPRESA=@EMPRESA " & _
                  "     AND CALENDARIO=@CALENDARIO and CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) >= @FECHAINICIO " & _
                  "         and CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) <= @FECHAFIN " & _
                  "ORDER BY AÑO, MES, DIA"
            Dim cmd2 As New SqlCommand(sql, db)
            cmd2.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            cmd2.Parameters.Add("@CALENDARIO", SqlDbType.Int).Value = Calendario
            cmd2.Parameters.Add("@FECHAINICIO", SqlDbType.DateTime).Value = Format(Date.Parse("01/" & cmbMes.Text & "/" & txtAño.Text), "dd/MM/yyyy")
            cmd2.Parameters.Add("@FECHAFIN", SqlDbType.DateTime).Value = Format(Date.Parse("01/" & cmbMes.Text & "/" & txtAño.Text).AddMonths(1).AddDays(-1), "dd/MM/yyyy")
            Dim dA2 As New SqlDataAdapter
            dA2.SelectCommand = cmd2
            Dim dt2 As New DataTable
            dA2.Fill(dt2)

            ' Result layout: 11 descriptive columns, indices 0–10, then ActivaP1–6, ReactivaP1–6
            ' and MaximetroP1–6.
            Dim dtHorarios2 As New DataTable
            dtHorarios2.Columns.Add("Cliente", Type.GetType("System.String"))
            dtHorarios2.Columns.Add("CodigoTarifa", Type.GetType("System.Int32"))
            dtHorarios2.Columns.Add("Tarifa", Type.GetType("System.String"))
            dtHorarios2.Columns.Add("CUPS", Type.GetType("System.String"))
            dtHorarios2.Columns.Add("Potencia", Type.GetType("System.Double"))
            dtHorarios2.Columns.Add("Agregacion", Type.GetType("System.String"))
            dtHorarios2.Columns.Add("NivelTension", Type.GetType("System.String"))
            dtHorarios2.Columns.Add("Comercializadora", Type.GetType("System.String"))
            dtHorarios2.Columns.Add("FechaDesde", Type.GetType("System.String"))
            dtHorarios2.Columns.Add("FechaHasta", Type.GetType("System.String"))
            dtHorarios2.Columns.Add("Telegestionado", Type.GetType("System.String"))
            For t = 1 To 6
                dtHorarios2.Columns.Add("ActivaP" & t, Type.GetType("System.Double"))
            Next
            For t = 1 To 6
                dtHorarios2.Columns.Add("ReactivaP" & t, Type.GetType("System.Double"))
            Next
            For t = 1 To 6
                dtHorarios2.Columns.Add("MaximetroP" & t, Type.GetType("System.Double"))
            Next
            Dim dv2 As New DataView(dt2)
            Dim dr2 As DataRow

            ' Each pass covers one client/aggregation pair. The client number is concatenated
            ' unquoted and the aggregation in quotes.
            For i = 0 To dtCliente.Rows.Count - 1
                dv.RowFilter = "Cliente=" & dtCliente.Rows(i)("Cliente") & " and Agregacion='" & dtCliente.Rows(i)("Agregacion") & "'"
                ' Sorting by Dia makes `dv(0)` the earliest day of this pair. That row supplies
                ' the tariff code used to find calendar rows for every day.
                dv.Sort = "Dia"


                Dim ActivaP1 As Double = 0
                Dim ActivaP2 As Double = 0
                Dim ActivaP3 As Double = 0
                Dim ActivaP4 As Double = 0
                Dim ActivaP5 As Double = 0
                Dim ActivaP6 As Double = 0

                For Each rowDia In dv.ToTable.Rows
                    ' The filter selects the calendar row for this tariff on this exact year,
                    ' month and day. At most the first match is used.
                    dv2.RowFilter = "Tarifa=" & dv(0)("CodigoTarifa") & " and Año=" & rowDia("Año") & " and Mes=" & rowDia("Mes") & "  and Dia=" & rowDia("Dia") & " "

                    Dim P1 As Double = 0
                    Dim P2 As Double = 0
                    Dim P3 As Double = 0
                    Dim P4 As Double = 0
                    Dim P5 As Double = 0
                    Dim P6 As Double = 0
                    ' A day with no calendar row contributes 0 to every period.
                    If dv2.ToTable.Rows.Count = 0 Then
                        'este dia no se perfilo
                    Else
                        ' This is the same hour-to-period mapping as the tariff branch, except
                        ' that the energy comes from the current day's own row.
                        For h = 1 To 25
                            Select Case dv2.ToTable.Rows(0)("Hora" & h)
                                Case 1
                                    P1 += rowDia("CC_Activa" & h)
                                Case 2
                                    P2 += rowDia("CC_Activa" & h)
                                Case 3
                                    P3 += rowDia("CC_Activa" & h)
                                Case 4
                                    P4 += rowDia("CC_Activa" & h)
                                Case 5
                                    P5 += rowDia("CC_Activa" & h)
                                Case 6
                                    P6 += rowDia("CC_Activa" & h)
                            End Select
                        Next
                    End If
                    ActivaP1 += P1
                    ActivaP2 += P2
                    ActivaP3 += P3
                    ActivaP4 += P4
                    ActivaP5 += P5
                    ActivaP6 += P6
                Next

                ' The descriptive fields are taken from the first row of the filtered, day-sorted
                ' view, which is the earliest day.
                dr2 = dtHorarios2.NewRow
                dr2("Cliente") = dtCliente.Rows(i)("Cliente")
                Dim dr = dv.ToTable.Rows(0)
                dr2("CUPS") = dr("CUPS")
                dr2("Potencia") = dr("PCKW_AB")
                dr2("Agregacion") = dr("Agregacion")
                ' Voltage level and retailer are fixed-position slices of the aggregation code.
                ' For a code "ABCDEFGHIJKL", the retailer is characters 4–7 ("EFGH") and the level
                ' is 9–10 ("JK"). A shorter code throws, and the error handler resumes at the next
                ' statement.
                dr2("NivelTension") = dr("Agregacion").ToString.Substring(9, 2)
                dr2("Comercializadora") = dr("Agregacion").ToString.Substring(4, 4)
                ' The first and last days of this pair are the minimum and maximum DIA, joined
                ' with the chosen month and year and parsed as dates. For example, a minimum day
                ' of 3 in month 2 of 2020 gives 3 Feb 2020. The value is stored in a String
                ' column.
                dr2("FechaDesde") = Date.Parse(dv.ToTable.Compute("MIN(DIA)", "") & "/" & cmbMes.Text & "/" & txtAño.Text)
                dr2("FechaHasta") = Date.Parse(dv.ToTable.Compute("MAX(DIA)", "") & "/" & cmbMes.Text & "/" & txtAño.Text)
                dr2("Tarifa") = dr("TARIFA")
                dr2("CodigoTarifa") = dr("CODIGOTARIFA")
                dr2("ActivaP1") = ActivaP1
                dr2("ActivaP2") = ActivaP2
                dr2("ActivaP3") = ActivaP3
                dr2("ActivaP4") = ActivaP4
                dr2("ActivaP5") = ActivaP5
                dr2("ActivaP6") = ActivaP6
                ' Reactive energy and maximeter columns are always filled with 0 here.
                ' Telegestionado is never assigned and stays empty.
                For j = 1 To 6
                    dr2("ReactivaP" & j) = 0
                    dr2("MaximetroP" & j) = 0
                Next
                dtHorarios2.Rows.Add(dr2)

                ' The progress text is refreshed for each client. Update forces an immediate
                ' repaint because the loop runs on the UI thread without yielding.
                Me.lblEstado.Text = "Cliente " & dtCliente.Rows(i)("Cliente") & " - " & i + 1 & " de " & dtCliente.Rows.Count
                Me.lblEstado.Update()
                Me.Update()

            Next

            ' `dv` is replaced by the client result table, with no sort applied.
            dv = New DataView(dtHorarios2)

            Me.gridClientes.SetDataBinding(dv.ToTable, "", True)
            ' Index 11 is ActivaP1, so the number format covers all 18 period columns.
            For col = 11 To gridClientes.Columns.Count - 1
                gridClientes.Columns(col).NumberFormat = "##,###0"
            Next
            ' Each display column of the first split is sized to its content after binding.
            For col = 0 To gridClientes.Columns.Count - 1
                gridClientes.Splits(0).DisplayColumns(col).AutoSize()
            Next

            gridTarifa.Visible = False
            grid.Visible = False
            gridClientes.Visible = True

            ' The progress text is cleared once all clients are processed.
            Me.lblEstado.Text = ""



        ElseIf OpcionElegida = 3 Then ' seleccionado nivel de horas
            ' The hours branch also shows lblHoras and enlarges the form, setting a minimum size
            ' so it cannot be shrunk below 1006×770.
            grid.Visible = True
            gridTarifa.Visible = False
            gridClientes.Visible = False
            lblHoras.Visible = True

            Me.Size = New Drawing.Size(1006, 770)
            Me.MinimumSize = New Drawing.Size(1006, 770)

            ' One row per day and aggregation with the 25 hourly sums and their total. The hour
            ' aliases are zero-padded (CC_Activa01…) so their names sort in hour order. Rows are
            ' ordered by day.
            Dim sql As String = "SELECT DIA, AGREGACION, " & _
                              "       SUM(ISNULL(CONSUMOH1,0))  AS CC_Activa01, SUM(ISNULL(CONSUMOH2,0))  AS CC_Activa02, SUM(ISNULL(CONSUMOH3,0))  AS CC_Activa03, SUM(ISNULL(CONSUMOH4,0))  AS CC_Activa04, SUM(ISNULL(CONSUMOH5,0))  AS CC_Activa05, SUM(ISNULL(CONSUMOH6,0))  AS CC_Activa06, SUM(ISNULL(CONSUMOH7,0))  AS CC_Activa07, SUM(ISNULL(CONSUMOH8,0))  AS CC_Activa08, SUM(ISNULL(CONSUMOH9,0))  AS CC_Activa09, SUM(ISNULL(CONSUMOH10,0)) AS CC_Activa10, SUM(ISNULL(CONSUMOH11,0)) AS CC_Activa11, SUM(ISNULL(CONSUMOH12,0)) AS CC_Activa12, SUM(ISNULL(CONSUMOH13,0)) AS CC_Activa13, SUM(ISNULL(CONSUMOH14,0)) AS CC_Activa14, SUM(ISNULL(CONSUMOH15,0)) AS CC_Activa15, SUM(ISNULL(CONSUMOH16,0)) AS CC_Activa16, SUM(ISNULL(CONSUMOH17,0)) AS CC_Activa17, SUM(ISNULL(CONSUMOH18,0)) AS CC_Activa18, SUM(ISNULL(CONSUMOH19,0)) AS CC_Activa19, SUM(ISNULL(CONSUMOH20,0)) AS CC_Activa20, SUM(ISNULL(CONSUMOH21,0)) AS CC_Activa21, SUM(ISNULL(CONSUMOH22,0)) AS CC_Activa22, SUM(ISNULL(CONSUMOH23,0)) AS CC_Activa23, SUM(ISNULL(CONSUMOH24,0)) AS CC_Activa24, SUM(ISNULL(CONSUMOH25,0)) AS CC_Activa25, " & _
                              "       SUM(ISNULL(CONSUMOH1 ,0))+SUM(ISNULL(CONSUMOH2 ,0))+SUM(ISNULL(CONSUMOH3 ,0))+SUM(ISNULL(CONSUMOH4,0))+SUM(ISNULL(CONSUMOH5 ,0))+ SUM(ISNULL(CONSUMOH6 ,0))+SUM(ISNULL(CONSUMOH7 ,0))+SUM(ISNULL(CONSUMOH8 ,0))+SUM(ISNULL(CONSUMOH9,0))+SUM(ISNULL(CONSUMOH10,0))+  SUM(ISNULL(CONSUMOH11,0))+SUM(ISNULL(CONSUMOH12,0))+SUM(ISNULL(CONSUMOH13,0))+SUM(ISNULL(CONSUMOH14,0))+SUM(ISNULL(CONSUMOH15,0))+ SUM(ISNULL(CONSUMOH16,0))+SUM(ISNULL(CONSUMOH17,0))+SUM(ISNULL(CONSUMOH18,0))+SUM(ISNULL(CONSUMOH19,0))+SUM(ISNULL(CONSUMOH20,0))+ SUM(ISNULL(CONSUMOH21,0))+SUM(ISNULL(CONSUMOH22,0))+SUM(ISNULL(CONSUMOH23,0))+SUM(ISNULL(CONSUMOH24,0))+SUM(ISNULL(CONSUMOH25,0)) AS Total " & _
                              "FROM PERFILADOFACTURASDistribuidora " & _
                              "WHERE EMPRESA=@EMPRESA AND AÑO=@AÑO AND MES=@MES " & _
                              "GROUP BY AGREGACION, DIA  " & _
                              "ORDER BY DIA "
            Dim cmd As New SqlCommand(sql, db)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@AÑO", SqlDbType.Int).Value = Integer.Parse(txtAño.Text)
            cmd.Parameters.Add("@MES", SqlDbType.Int).Value = Integer.Parse(cmbMes.Text)
            Dim dA As New SqlDataAdapter
            dA.SelectCommand = cmd
            Dim dt As New DataTable
            dA.Fill(dt)
            dv = New DataView(dt)

            ' Unlike the other branches, the grid is bound to the view itself rather than a copy.
            Me.grid.SetDataBinding(dv, "", True)
            gridTarifa.Visible = False
            grid.Visible = True
            gridClientes.Visible = False

        End If

        ' On normal completion the method exits here, so the handler below runs only after an
        ' error.
        Exit Sub
GestionarErrores:
        ' Error number 3704 is skipped silently. Execution continues at the statement after the
        ' failing one.
        If (Err.Number = 3704) Then
            Resume Next
        Else
            ' Any other error shows its description in a message box, and then execution also
            ' continues with the next statement.
            MessageBox.Show(Err.Description, "Welnerio")
            Resume Next
        End If
    End Sub
End Class
