' Builds hourly summaries of active energy for one year, split by access-tariff group, and shows
' them in two grids with an Excel export. The refresh button stores the chosen year in año and
' starts a BackgroundWorker, passing the selected tab index. DoWork runs the older-tariff query
' for tab 0 and the newer-tariff query for any other tab, and each query replaces its own
' DataTable field. RunWorkerCompleted then wraps both tables in new DataViews and rebinds both
' grids. The export button writes every table that has rows. Both queries embed the October
' clock-change dates from fechaCambioOctubre, so año must hold a valid year before either query
' runs.
Imports C1.Win.C1TrueDBGrid
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class frmCCH_ResumenTarifario
    Dim cmdResumenCCH As SqlCommand
    Dim cmdTarifas As SqlCommand
    Dim daResumenCCH As SqlDataAdapter
    ''' <summary>
    ''' sacarResumenCCH replaces this table as a whole on the worker thread. The grid sees the new
    ''' data only after RunWorkerCompleted, and the export reads whatever table is current, so a
    ''' failed query leaves the earlier results in both places.
    ''' </summary>
    Dim dtResumenCCH As New DataTable
    ''' <summary>
    ''' Plays the same role for sacarResumenCCH_Nuevas, for GridPuntosNuevos and for the second
    ''' export file.
    ''' </summary>
    Dim dtResumenCCHNuevos As New DataTable
    ''' <summary>
    ''' Both views are rebuilt in RunWorkerCompleted. Each refresh swaps in a new DataTable, and a
    ''' view stays tied to the table it was built on.
    ''' </summary>
    Dim dvResumenCCH As New DataView
    Dim dvResumenCCHNuevos As New DataView
    Dim daTarifas As SqlDataAdapter
    Dim dtTarifas As New DataTable
    Dim dvTarifas As New DataView
    ''' <summary>
    ''' Holds the path of the file being exported, and is reassigned before each write. After
    ''' exporting both tables it holds the second path.
    ''' </summary>
    Dim fichero As String
    ''' <summary>
    ''' Stays 0 until the first refresh. New Date(0, 10, 31) in fechaCambioOctubre would throw, so
    ''' the queries run only after btnActualizar_Click copies the combo's year here.
    ''' </summary>
    Dim año As Integer = 0
    ''' <summary>
    ''' Declared WithEvents, so the Handles clauses attach to whichever instance is assigned. Each
    ''' refresh assigns a new worker, and the DoWork and RunWorkerCompleted handlers move to it.
    ''' </summary>
    Friend WithEvents bg As BackgroundWorker

    ''' <summary>
    ''' Date of the October clock change (last Sunday of October) of año plus dias days, as yyyy-MM-dd.
    ''' </summary>
    Private Function fechaCambioOctubre(dias As Integer) As String
        Dim ultimo As New Date(año, 10, 31)
        ' DayOfWeek counts Sunday as 0, so subtracting it from 31 October lands on the last Sunday
        ' on or before that date. For example, 31 October 2023 is a Tuesday (2), which gives 29
        ' October with dias 0 and 30 October with dias 1. The invariant culture keeps the
        ' yyyy-MM-dd text fixed, so it matches the CONVERT style 120 prefixes that the queries
        ' compare it with.
        Return ultimo.AddDays(dias - CInt(ultimo.DayOfWeek)).ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        Try
            ' Export is attempted when at least one of the two tables has rows. Each table is
            ' checked again below, so an empty table produces no file.
            If dtResumenCCH.Rows.Count > 0 Or dtResumenCCHNuevos.Rows.Count > 0 Then
                If dtResumenCCH.Rows.Count > 0 Then
                    ' Each table has its own fixed file name under AppPath(True), so repeated
                    ' exports target the same names.
                    fichero = AppPath(True) & "ResumenCHH_GrupoTarifario.xlsx"
                    ExcelDataTable(dtResumenCCH, fichero, True)
                End If

                If dtResumenCCHNuevos.Rows.Count > 0 Then
                    fichero = AppPath(True) & "ResumenCHH_GrupoTarifario_Nuevo.xlsx"
                    ExcelDataTable(dtResumenCCHNuevos, fichero, True)
                End If

                ' Shown once, after whichever files were due have been written.
                MessageBox.Show("Fichero exportado correctamente", "Welnerio")
            Else
                MessageBox.Show("No hay datos para exportar", "Welnerio")
            End If
        Catch ex As Exception
            ' A failure in either write ends up here. If the first file was written and the second
            ' fails, only the error message appears.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Me.Close()
    End Sub

    Private Sub frmCCH_ResumenTarifario_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Preselects the first year in the combo. An empty combo makes this assignment throw,
            ' and the Catch below reports it.
            cmbAño.SelectedIndex = 0
        Catch ex As Exception
            MsgBox("Error Cambios ResumenTarifario: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread for any tab other than 0. Readings from CCH_FACT and TCURVAS go
    ''' through the same day and hour normalisation, then UNION ALL stacks them so both sources add
    ''' into the same Dia, Hora and epoca group. Conditional SUMs then turn each tarifaXML code from
    ''' 018 to 025 (integer literals 18 to 25) into its own column. The SqlCommand here is a local
    ''' that shadows the form field of the same name.
    ''' </summary>
    Sub sacarResumenCCH_Nuevas()
        Try
            ' The hour-0 reading closes the previous day. For example, 15/03 00:00 becomes Dia
            ' 14/03 with Hora 24. If that reading is on the day after the October clock change
            ' (last Sunday of October), Hora is 25 instead. Readings on the change day use
            ' hour + 1 - epoca, so hour 2 gives 2 with epoca 1
            ' and 1 with epoca 2. For other hours Dia keeps the reading's time. The window starts
            ' at 01/01 01:00 and includes 01/01 00:00 of the next year, which is Hora 24 of 31
            ' December. With day and month both 01, the literal reads the same in either date
            ' order.
            Dim cmdResumenCCH As New SqlCommand("WITH CCH_BASE AS (
                                                    SELECT 
                                                        CASE 
                                                            WHEN DATEPART(HOUR, FECHAMED) = 0 THEN CONVERT(DATETIME, DATEADD(DAY, -1, FECHAMED)) 
                                                            ELSE CONVERT(DATETIME, FECHAMED) 
                                                        END AS Dia,
                                                        CASE 
                                                            WHEN DATEPART(HOUR, FECHAMED) = 0 THEN 
                                                                CASE WHEN CONVERT(VARCHAR(16), FECHAMED, 120) = '" & fechaCambioOctubre(1) & " 00:00' THEN 25 
                                                                     ELSE 24 
                                                                END
                                                            ELSE 
                                                                CASE WHEN CONVERT(VARCHAR(10), FECHAMED, 120) = '" & fechaCambioOctubre(0) & "' 
                                                                     THEN DATEPART(HOUR, FECHAMED) + 1 - epoca 
                                                                     ELSE DATEPART(HOUR, FECHAMED) 
                                                                END 
                                                        END AS Hora,
                                                        epoca,
                                                        t.tarifaXML,
                                                        cch.ACTIVAEINC
                                                    FROM " & nombreBDTM & "..CCH_FACT cch
                                                    LEFT JOIN Abonados a ON cch.Cliente = a.codabonado
                                                    LEFT JOIN EstructuraTarifasPeajes e ON a.TarifaPeaje = e.Tarifa
                                                    LEFT JOIN Tarifasaccesocne t ON t.Codigo = e.tarifa
                                                    WHERE FECHAMED >= '01/01/" & año & " 01:00' AND FECHAMED <= '01/01/" & año + 1 & " 00:00'
                                                ),
                                                TC_BASE AS (
                                                    SELECT 
                                                        CASE 
                                                            WHEN DATEPART(HOUR, FECHAMED) = 0 THEN CONVERT(DATETIME, DATEADD(DAY, -1, FECHAMED)) 
                                                            ELSE CONVERT(DATETIME, FECHAMED) 
                                                        END AS Dia,
                                                        CASE 
                                                            WHEN DATEPART(HOUR, FECHAMED) = 0 THEN 
                                                                CASE WHEN CONVERT(VARCHAR(16), FECHAMED, 120) = '" & fechaCambioOctubre(1) & " 00:00' THEN 25 
                                                                     ELSE 24 
                                                                END
                                                            ELSE 
                                                                CASE WHEN CONVERT(VARCHAR(10), FECHAMED, 120) = '" & fechaCambioOctubre(0) & "' 
                                                                     THEN DATEPART(HOUR, FECHAMED) + 1 - epoca 
                                                                     ELSE DATEPART(HOUR, FECHAMED) 
                                                                END 
                                                        END AS Hora,
                                                        epoca,
                                                        t.tarifaXML,
                                                        TC.ACTIVAEINC
                                                    FROM " & nombreBDTM & "..TCURVAS TC
                                                    LEFT JOIN Abonados a ON TC.Cliente = a.codabonado
                                                    LEFT JOIN EstructuraTarifasPeajes e ON a.TarifaPeaje = e.Tarifa
                                                    LEFT JOIN Tarifasaccesocne t ON t.Codigo = e.tarifa
                                                    WHERE FECHAMED >= '01/01/" & año & " 01:00' AND FECHAMED <= '01/01/" & año + 1 & " 00:00'
                                                ),
                                                UNION_ALL AS (
                                                    SELECT * FROM CCH_BASE
                                                    UNION ALL
                                                    SELECT * FROM TC_BASE
                                                )
                                                SELECT 
                                                    Dia,
                                                    Hora,
                                                    epoca,
                                                    SUM(CASE WHEN tarifaXML = 018 THEN ACTIVAEINC ELSE 0 END) AS [20TD],
                                                    SUM(CASE WHEN tarifaXML = 019 THEN ACTIVAEINC ELSE 0 END) AS [30TD],
                                                    SUM(CASE WHEN tarifaXML = 020 THEN ACTIVAEINC ELSE 0 END) AS [61TD],
                                                    SUM(CASE WHEN tarifaXML = 021 THEN ACTIVAEINC ELSE 0 END) AS [62TD],
                                                    SUM(CASE WHEN tarifaXML = 022 THEN ACTIVAEINC ELSE 0 END) AS [63TD],
                                                    SUM(CASE WHEN tarifaXML = 023 THEN ACTIVAEINC ELSE 0 END) AS [64TD],
                                                    SUM(CASE WHEN tarifaXML = 024 THEN ACTIVAEINC ELSE 0 END) AS [30TDVE],
                                                    SUM(CASE WHEN tarifaXML = 025 THEN ACTIVAEINC ELSE 0 END) AS [61TDVE]
                                                FROM UNION_ALL
                                                GROUP BY Dia, Hora, epoca
                                                ORDER BY Dia, Hora, epoca
                                                ", db)

            ' Fill loads a fresh table that replaces dtResumenCCHNuevos. This is the table bound
            ' to GridPuntosNuevos on completion.
            daResumenCCH = New SqlDataAdapter
            ' Zero removes the command timeout, so a full-year scan waits as long as the server
            ' needs. Running on the worker keeps the form responsive meanwhile.
            cmdResumenCCH.CommandTimeout = 0
            daResumenCCH.SelectCommand = cmdResumenCCH
            ' The LEFT JOINs keep readings whose client or tariff has no match. Those readings add
            ' 0 to every column but still create their Dia, Hora and epoca row.
            Dim dtNuevos As New DataTable
            daResumenCCH.Fill(dtNuevos)
            ' Assigned only after Fill returns. If Fill throws, this line is skipped and the
            ' previous table stays bound.
            dtResumenCCHNuevos = dtNuevos
        Catch ex As Exception
            ' Query failures are reported here, inside DoWork. Because the exception is caught,
            ' RunWorkerCompleted receives no e.Error for it.
            MsgBox("Error Cambios ResumenTarifario: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread for tab 0. Tariffs come from the [abonados historico] row with
    ''' cambiotd = 1. The outer query sums CCH_FACT readings of code 001 into column 20A. Each of T2
    ''' to T9 sums one other code per timestamp and epoca: codes 005, 004, 006, 007 and 008 come
    ''' from CCH_FACT, and codes 003, 011 and 012 come from TCURVAS. Dia, Hora and the year window
    ''' follow the same rules as in sacarResumenCCH_Nuevas.
    ''' </summary>
    Sub sacarResumenCCH()
        Try
            ' The derived tables join on the raw timestamp, its hour and epoca rather than on the
            ' shifted Dia and Hora, so an hour-0 reading meets its partners before being moved to
            ' the previous day. The outer WHERE requires t.tarifaXML = 001, so a timestamp with no
            ' 001 reading yields no row even if other codes have readings there.
            cmdResumenCCH = New SqlCommand("SELECT (Case WHEN datepart(HH,cch.FECHAMED) = 0 then CONVERT(DATETIME,dateadd(dd,-1,cch.FECHAMED)) else CONVERT(DATETIME,cch.FECHAMED)END) as Dia, 
	case 
		when datepart(HH,cch.FECHAMED)=0 
			then (case when CONVERT(VARCHAR(16),cch.FECHAMED,120) = '" & fechaCambioOctubre(1) & " 00:00' then 25 else 24 END) 
			else (Case CONVERT(VARCHAR(10),cch.FECHAMED,120) WHEN '" & fechaCambioOctubre(0) & "' 
										then datepart(HH,cch.FECHAMED) + 1 - cch.epoca 
										else datepart(HH,cch.FECHAMED)	END) END as Hora
                  ,sum(cch.ACTIVAEINC) as '20A', t2.ActivaEinc as '21A', t3.ActivaEinc as '20DHA',t8.ActivaEinc as '20DHS', t4.ActivaEinc as '21DHA', t9.ActivaEinc as '21DHS', t5.ActivaEinc as '30A', t6.ActivaEinc as '31A', t7.ActivaEinc as '61A'
              FROM " & nombreBDTM & "..CCH_FACT cch 
	            left join Abonados a on cch.Cliente = a.codabonado
	         Left JOIN [abonados historico] On a.empresa=[abonados historico].empresa And [abonados historico].cambiotd=1 And a.codabonado=[abonados historico].codabonado 
                            Left Join tarifasaccesoCNE t on [abonados historico].tarifapeaje = t.Codigo 
	            FULL OUTER JOIN
			              (SELECT CONVERT(DATETIME,FECHAMED)as Dia, datepart(HH,FECHAMED)as Hora
				              ,sum(ACTIVAEINC) as ACTIVAEINC,epoca
			              FROM " & nombreBDTM & ".[dbo].[CCH_FACT] cch 
				            left join Abonados a on cch.Cliente = a.codabonado
				          Left JOIN [abonados historico] On a.empresa=[abonados historico].empresa And [abonados historico].cambiotd=1 And a.codabonado=[abonados historico].codabonado 
                            Left Join tarifasaccesoCNE t on [abonados historico].tarifapeaje = t.Codigo 
			              WHERE FECHAMED >='01/01/" & año & " 01:00' and FECHAMED <='01/01/" & año + 1 & " 00:00' and t.tarifaXML = 005 
			              Group by Fechamed,epoca) T2
		            on CONVERT(DATETIME,cch.FECHAMED)=t2.dia
		            and datepart(HH,cch.FECHAMED)=t2.hora
                          and cch.epoca=t2.epoca
	            FULL OUTER JOIN
			              (SELECT CONVERT(DATETIME,FECHAMED)as Dia, datepart(HH,FECHAMED)as Hora
				              ,sum(ACTIVAEINC) as ACTIVAEINC,epoca
			              FROM " & nombreBDTM & ".[dbo].[CCH_FACT] cch 
				            left join Abonados a on cch.Cliente = a.codabonado
				         Left JOIN [abonados historico] On a.empresa=[abonados historico].empresa And [abonados historico].cambiotd=1 And a.codabonado=[abonados historico].codabonado 
                            Left Join tarifasaccesoCNE t on [abonados historico].tarifapeaje = t.Codigo 
			              WHERE FECHAMED >='01/01/" & año & " 01:00' and FECHAMED <='01/01/" & año + 1 & " 00:00' and t.tarifaXML = 004
			              Group by Fechamed,epoca) T3
		            on CONVERT(DATETIME,cch.FECHAMED)=t3.dia
		            and datepart(HH,cch.FECHAMED)=t3.hora
                          and cch.epoca=t3.epoca
	            FULL OUTER JOIN
			              (SELECT CONVERT(DATETIME,FECHAMED)as Dia, datepart(HH,FECHAMED)as Hora
				              ,sum(ACTIVAEINC) as ACTIVAEINC,epoca
			              FROM " & nombreBDTM & ".[dbo].[CCH_FACT] cch 
				            left join Abonados a on cch.Cliente = a.codabonado
				        Left JOIN [abonados historico] On a.empresa=[abonados historico].empresa And [abonados historico].cambiotd=1 And a.codabonado=[abonados historico].codabonado 
                            Left Join tarifasaccesoCNE t on [abonados historico].tarifapeaje = t.Codigo 
			              WHERE FECHAMED >='01/01/" & año & " 01:00' and FECHAMED <='01/01/" & año + 1 & " 00:00' and t.tarifaXML = 006
			              Group by Fechamed,epoca) T4
		            on CONVERT(DATETIME,cch.FECHAMED)=t4.dia
		            and datepart(HH,cch.FECHAMED)=t4.hora
                          and cch.epoca=t4.epoca
	            FULL OUTER JOIN
			              (SELECT CONVERT(DATETIME,FECHAMED)as Dia, datepart(HH,FECHAMED)as Hora
				              ,sum(ACTIVAEINC) as ACTIVAEINC,epoca
			              FROM " & nombreBDTM & ".[dbo].TCURVAS TC
				            left join Abonados a on TC.Cliente = a.codabonado
				       Left JOIN [abonados historico] On a.empresa=[abonados historico].empresa And [abonados historico].cambiotd=1 And a.codabonado=[abonados historico].codabonado 
                            Left Join tarifasaccesoCNE t on [abonados historico].tarifapeaje = t.Codigo 
			              WHERE FECHAMED >='01/01/" & año & " 01:00' and FECHAMED <='01/01/" & año + 1 & " 00:00' and t.tarifaXML = 003
			              Group by Fechamed,epoca) T5
		            on CONVERT(DATETIME,cch.FECHAMED)=t5.dia
		            and datepart(HH,cch.FECHAMED)=t5.hora
                          and cch.epoca=t5.epoca
		            FULL OUTER JOIN
			              (SELECT CONVERT(DATETIME,FECHAMED)as Dia, datepart(HH,FECHAMED)as Hora
				              ,sum(ACTIVAEINC) as ACTIVAEINC,epoca
			              FROM " & nombreBDTM & ".[dbo].TCURVAS TC
				            left join Abonados a on TC.Cliente = a.codabonado
				          Left JOIN [abonados historico] On a.empresa=[abonados historico].empresa And [abonados historico].cambiotd=1 And a.codabonado=[abonados historico].codabonado 
                            Left Join tarifasaccesoCNE t on [abonados historico].tarifapeaje = t.Codigo 
			              WHERE FECHAMED >='01/01/" & año & " 01:00' and FECHAMED <='01/01/" & año + 1 & " 00:00' and t.tarifaXML = 011
			              Group by Fechamed,epoca) T6
		            on CONVERT(DATETIME,cch.FECHAMED)=t6.dia
		            and datepart(HH,cch.FECHAMED)=t6.hora
                          and cch.epoca=t6.epoca
		            FULL OUTER JOIN
			              (SELECT CONVERT(DATETIME,FECHAMED)as Dia, datepart(HH,FECHAMED)as Hora
				              ,sum(ACTIVAEINC) as ACTIVAEINC,epoca
			              FROM " & nombreBDTM & ".[dbo].TCURVAS TC 
				            left join Abonados a on TC.Cliente = a.codabonado
				           Left JOIN [abonados historico] On a.empresa=[abonados historico].empresa And [abonados historico].cambiotd=1 And a.codabonado=[abonados historico].codabonado 
                            Left Join tarifasaccesoCNE t on [abonados historico].tarifapeaje = t.Codigo 
			              WHERE FECHAMED >='01/01/" & año & " 01:00' and FECHAMED <='01/01/" & año + 1 & " 00:00' and t.tarifaXML = 012
			              Group by Fechamed,epoca) T7
		            on CONVERT(DATETIME,cch.FECHAMED)=t7.dia
		            and datepart(HH,cch.FECHAMED)=t7.hora
                          and cch.epoca=t7.epoca
                    FULL OUTER JOIN
			              (SELECT CONVERT(DATETIME,FECHAMED)as Dia, datepart(HH,FECHAMED)as Hora
				              ,sum(ACTIVAEINC) as ACTIVAEINC,epoca
			              FROM " & nombreBDTM & ".[dbo].[CCH_FACT] cch 
				            left join Abonados a on cch.Cliente = a.codabonado
				          Left JOIN [abonados historico] On a.empresa=[abonados historico].empresa And [abonados historico].cambiotd=1 And a.codabonado=[abonados historico].codabonado 
                            Left Join tarifasaccesoCNE t on [abonados historico].tarifapeaje = t.Codigo 
			              WHERE FECHAMED >='01/01/" & año & " 01:00' and FECHAMED <='01/01/" & año + 1 & " 00:00' and t.tarifaXML = 007
			              Group by Fechamed,epoca) T8
		            on CONVERT(DATETIME,cch.FECHAMED)=t8.dia
		            and datepart(HH,cch.FECHAMED)=t8.hora
                          and cch.epoca=t8.epoca
                    FULL OUTER JOIN
			              (SELECT CONVERT(DATETIME,FECHAMED)as Dia, datepart(HH,FECHAMED)as Hora
				              ,sum(ACTIVAEINC) as ACTIVAEINC,epoca
			              FROM " & nombreBDTM & ".[dbo].[CCH_FACT] cch 
				            left join Abonados a on cch.Cliente = a.codabonado
				         Left JOIN [abonados historico] On a.empresa=[abonados historico].empresa And [abonados historico].cambiotd=1 And a.codabonado=[abonados historico].codabonado 
                            Left Join tarifasaccesoCNE t on [abonados historico].tarifapeaje = t.Codigo 
			              WHERE FECHAMED >='01/01/" & año & " 01:00' and FECHAMED <='01/01/" & año + 1 & " 00:00' and t.tarifaXML = 008
			              Group by Fechamed,epoca) T9
		            on CONVERT(DATETIME,cch.FECHAMED)=t9.dia
		            and datepart(HH,cch.FECHAMED)=t9.hora
                          and cch.epoca=t9.epoca
              WHERE FECHAMED >='01/01/" & año & " 01:00' and FECHAMED <='01/01/" & año + 1 & " 00:00' and t.tarifaXML = 001
              Group by cch.Fechamed, t2.activaeinc, t3.activaeinc, t4.activaeinc, t5.activaeinc, t6.activaeinc, t7.activaeinc, t8.activaeinc, t9.activaeinc,cch.epoca
              order by fechamed,cch.epoca desc", db)

            ' The t2 to t9 values can appear in GROUP BY because each derived table has one row
            ' per timestamp and epoca. Ordering by epoca descending puts the epoca 2 row (Hora 1)
            ' before the epoca 1 row (Hora 2) at 02:00 on the change day.
            daResumenCCH = New SqlDataAdapter
            ' As in the other query, zero disables the timeout for a long scan.
            cmdResumenCCH.CommandTimeout = 0
            daResumenCCH.SelectCommand = cmdResumenCCH
            ' Fills a fresh table that replaces dtResumenCCH, the table bound to gridPuntos and
            ' exported to ResumenCHH_GrupoTarifario.xlsx.
            Dim dtViejas As New DataTable
            daResumenCCH.Fill(dtViejas)
            ' Replaced only after Fill succeeds, so an error keeps the earlier results for the
            ' grid and the export.
            dtResumenCCH = dtViejas
        Catch ex As Exception
            ' Reported inside DoWork, like the other query's failures, so e.Error stays Nothing
            ' for them.
            MsgBox("Error Cambios ResumenTarifario: " & ex.Message)
        End Try
    End Sub

    Private Sub btnActualizar_Click(sender As Object, e As EventArgs) Handles btnActualizar.Click
        Try
            ' SelectedItem is converted implicitly to Integer. The worker reads año when it builds
            ' the date literals and calls fechaCambioOctubre.
            año = cmbAño.SelectedItem
            ' Shown now and hidden by RunWorkerCompleted, or hidden by the Catch below if starting
            ' the worker fails.
            cargando.Visible = True

            ' Verifica si el BackgroundWorker ya está en ejecución
            If bg Is Nothing OrElse Not bg.IsBusy Then
                ' Ejecuta una tarea en segundo plano
                bg = New BackgroundWorker()
                ' Assigning the new worker to the WithEvents field wires its handlers before
                ' RunWorkerAsync starts it. The tab index travels as the argument, so DoWork never
                ' reads a UI control. Switching tabs later does not change which query runs.
                bg.RunWorkerAsync(pestañas.SelectedIndex)
            Else
                ' The running query carries on and the indicator stays visible until that worker
                ' completes.
                MessageBox.Show("El proceso está actualmente en ejecución.", "Welnerio")
            End If
        Catch ex As Exception
            MsgBox("Error ResumenCCH al actualizar listado: " & ex.Message)
            ' Hides the indicator here because no worker completion will come to hide it.
            cargando.Visible = False
        End Try
    End Sub

    Private Sub bg_DoWork(sender As Object, e As DoWorkEventArgs) Handles bg.DoWork
        ' Index 0 refreshes dtResumenCCH. Every other index refreshes dtResumenCCHNuevos.
        If CInt(e.Argument) = 0 Then
            sacarResumenCCH()
        Else
            sacarResumenCCH_Nuevas()
        End If
    End Sub

    Private Sub bg_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bg.RunWorkerCompleted
        ' Set only for exceptions that escape DoWork. Both query methods catch their own errors,
        ' so this covers failures outside them, such as converting the argument.
        If e.Error IsNot Nothing Then
            MsgBox("Error ResumenCCH al actualizar listado: " & e.Error.Message)
        End If
        ' Both grids are rebound after every run even though only one table changed. The other
        ' grid gets a new view over its unchanged table.
        dvResumenCCH = New DataView(dtResumenCCH)
        gridPuntos.SetDataBinding(dvResumenCCH, "", True)

        dvResumenCCHNuevos = New DataView(dtResumenCCHNuevos)
        GridPuntosNuevos.SetDataBinding(dvResumenCCHNuevos, "", True)

        ' Runs whether or not the work failed, so the indicator never stays visible after a run
        ' ends.
        cargando.Visible = False
    End Sub
End Class
