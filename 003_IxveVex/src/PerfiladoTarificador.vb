' Spreads a bill's per-period active and reactive energy totals over the hours of each day in the
' billed range, and builds the aggregation code that says how the totals are grouped.
' PerfilarFactura and PerfilarFacturaNuevo read the measurement and meter-type fields from that
' code and regroup the six period totals to match. They then get per-period coefficient sums from
' ObtenerCoeficientesAcumulados or its Nuevo twin, trying the first profile table and then the
' second. Next they walk the hourly profile rows day by day and write one row per day into the
' shared dtPerfilado table through the GuardarPerfilado helpers. The first family works from the
' db connection with the CalendarioHoras and CALENDARIO tables; the Nuevo family works from dbNew
' and a calendar DataTable the caller passes in.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text

Module PerfiladoTarificador
    ''' <summary>
    ''' Result table shared by every profiling call. Each PerfilarFactura or PerfilarFacturaNuevo
    ''' call replaces it with a new empty table, and the GuardarPerfilado helpers add rows to it, so
    ''' those helpers only work after a profiling call has built it.
    ''' </summary>
    Dim dtPerfilado As DataTable

    ''' <summary>
    ''' Returns one row per day in the range with the active energy of each hour in ConsumoH1 to
    ''' ConsumoH25. Returns Nothing when the aggregation code is blank, when neither profile table
    ''' has coefficients for the range, or when the range holds no profile rows. Each hour gets the
    ''' total of its tariff period times the hour's coefficient, divided by the sum of that period's
    ''' coefficients over the whole range.
    ''' </summary>
    Public Function PerfilarFactura(Cliente As Long, w_Agregacion As String, w_Activa1 As Long, w_Activa2 As Long, w_Activa3 As Long, w_Activa4 As Long, w_Activa5 As Long, w_Activa6 As Long, w_Reactiva1 As Long, w_Reactiva2 As Long, w_Reactiva3 As Long, w_Reactiva4 As Long, w_Reactiva5 As Long, w_Reactiva6 As Long, Tarifa As Integer, desdeFecha As Date, hastaFecha As Date, NombreTarifa As String, NumeroFactura As Long, calendario As Integer, bPerfilar30en6P As Boolean) As DataTable

        Dim Consumo_Acumulado_A As Long
        Dim Consumo_Acumulado_R As Long
        Dim w_Coeficiente As Double
        Dim w_Diferencia_A As Double
        Dim w_Diferencia_R As Double
        ' These keep whatever the second RoundSys call strips from each hour's value. That amount
        ' is added to the next hour, so the remainders carry forward across the whole run rather
        ' than being dropped hour by hour.
        Dim w_Diferencia_A_Aux As Double
        Dim w_Diferencia_R_Aux As Double

        Dim w_Activa1_Aux As Long
        Dim w_Activa2_Aux As Long
        Dim w_Activa3_Aux As Long
        Dim w_Activa4_Aux As Long
        Dim w_Activa5_Aux As Long
        Dim w_Activa6_Aux As Long

        Dim w_Reactiva1_Aux As Long
        Dim w_Reactiva2_Aux As Long
        Dim w_Reactiva3_Aux As Long
        Dim w_Reactiva4_Aux As Long
        Dim w_Reactiva5_Aux As Long
        Dim w_Reactiva6_Aux As Long

        ' Columns must match the names the GuardarPerfilado helpers write: Cliente, Factura, Año,
        ' Mes, Dia and ConsumoH1 to ConsumoH25.
        dtPerfilado = New DataTable
        dtPerfilado.Columns.Add("Cliente", Type.GetType("System.Int32"))
        dtPerfilado.Columns.Add("Factura", Type.GetType("System.Int32"))
        dtPerfilado.Columns.Add("Año", Type.GetType("System.Int16"))
        dtPerfilado.Columns.Add("Mes", Type.GetType("System.Int16"))
        dtPerfilado.Columns.Add("Dia", Type.GetType("System.Int16"))
        ' Twenty-five hour columns give the day with an extra hour a slot for hour 25.
        For i As Integer = 1 To 25
            dtPerfilado.Columns.Add("ConsumoH" & i, Type.GetType("System.Double"))
        Next

        Dim w_Magnitud As String = ""

        Dim ErrCoeficientesOK As Object = Nothing

        ' Arrays run from index 0 to 25. Only indexes 1 to 25 are filled and stored, so an hour
        ' number from the profile row can be used as the index directly.
        Dim Perfil_IA(25) As Double
        Dim Perfil_IR(25) As Double


        ' Any runtime error shows a message, and Resume Next then carries on at the statement
        ' after the one that failed. A failing step therefore does not stop the profiling run.
        On Error GoTo ErrorHandler


        ' A blank aggregation code means there is no grouping to apply, so nothing is profiled.
        If Trim(w_Agregacion) = "" Then
            PerfilarFactura = Nothing
            Exit Function
        End If

        Dim w_Medida_calculada As String
        Dim w_Tipo_Maximetro As String

        ' The code is built by ObtenerAgregacionPassPool as year(4), retailer(4), one digit, "E0",
        ' measurement(2), meter type(2), "05". Characters 12-13 are therefore the measurement and
        ' 14-15 the meter type: in "0000" & "0123" & "0" & "E0" & "2A" & "E2" & "05" they read
        ' "2A" and "E2".
        w_Medida_calculada = Mid(w_Agregacion, 12, 2)
        w_Tipo_Maximetro = Mid(w_Agregacion, 14, 2)

        ' The measurement and meter type pick the coefficient column name stored in w_Magnitud.
        ' They also decide how the six period totals are regrouped before they are spread over the
        ' hours.
        Select Case w_Medida_calculada
            Case "2A", "21"
                Select Case w_Tipo_Maximetro
                    ' With one period, all six active totals are summed into slot 2 and the other
                    ' slots are zeroed, and the same is done for reactive. Only hours whose period
                    ' is 2 then get any energy.
                    Case "E1"
                        w_Magnitud = "CampoA"
                        Dim Maximetro_E1_A As Long
                        Maximetro_E1_A = w_Activa1 + w_Activa2 + w_Activa3 + w_Activa4 + w_Activa5 + w_Activa6
                        w_Activa1 = 0
                        w_Activa2 = Maximetro_E1_A
                        w_Activa3 = 0
                        w_Activa4 = 0
                        w_Activa5 = 0
                        w_Activa6 = 0
                        Dim Maximetro_E1_R As Long
                        Maximetro_E1_R = w_Reactiva1 + w_Reactiva2 + w_Reactiva3 + w_Reactiva4 + w_Reactiva5 + w_Reactiva6
                        w_Reactiva1 = 0
                        w_Reactiva2 = Maximetro_E1_R
                        w_Reactiva3 = 0
                        w_Reactiva4 = 0
                        w_Reactiva5 = 0
                        w_Reactiva6 = 0
                    ' Slot 1 keeps its value and slots 2 to 6 are summed into slot 3. For example
                    ' 100, 50, 20, 0, 0, 0 becomes 100, 0, 70, 0, 0, 0.
                    Case "E2"
                        w_Magnitud = "CampoB"
                        Dim Maximetro_P1_A As Long
                        Dim Maximetro_Resto_A As Long

                        Maximetro_P1_A = w_Activa1
                        Maximetro_Resto_A = w_Activa2 + w_Activa3 + w_Activa4 + w_Activa5 + w_Activa6
                        w_Activa1 = Maximetro_P1_A
                        w_Activa2 = 0
                        w_Activa3 = Maximetro_Resto_A
                        w_Activa4 = 0
                        w_Activa5 = 0
                        w_Activa6 = 0

                        Dim Maximetro_P1_R As Long
                        Dim Maximetro_Resto_R As Long
                        Maximetro_P1_R = w_Reactiva1
                        Maximetro_Resto_R = w_Reactiva2 + w_Reactiva3 + w_Reactiva4 + w_Reactiva5 + w_Reactiva6
                        w_Reactiva1 = Maximetro_P1_R
                        w_Reactiva2 = 0
                        w_Reactiva3 = Maximetro_Resto_R
                        w_Reactiva4 = 0
                        w_Reactiva5 = 0
                        w_Reactiva6 = 0
                    ' Same regrouping as the E2 case; only the coefficient column differs.
                    Case "E3"
                        w_Magnitud = "CampoD"

                        Dim Maximetro_P1_A As Long
                        Dim Maximetro_Resto_A As Long
                        Maximetro_P1_A = w_Activa1
                        Maximetro_Resto_A = w_Activa2 + w_Activa3 + w_Activa4 + w_Activa5 + w_Activa6
                        w_Activa1 = Maximetro_P1_A
                        w_Activa2 = 0
                        w_Activa3 = Maximetro_Resto_A
                        w_Activa4 = 0
                        w_Activa5 = 0
                        w_Activa6 = 0

                        Dim Maximetro_P1_R As Long
                        Dim Maximetro_Resto_R As Long
                        Maximetro_P1_R = w_Reactiva1
                        Maximetro_Resto_R = w_Reactiva2 + w_Reactiva3 + w_Reactiva4 + w_Reactiva5 + w_Reactiva6
                        w_Reactiva1 = Maximetro_P1_R
                        w_Reactiva2 = 0
                        w_Reactiva3 = Maximetro_Resto_R
                        w_Reactiva4 = 0
                        w_Reactiva5 = 0
                        w_Reactiva6 = 0


                End Select

            ' For these measurements the six totals pass through unchanged, and every period keeps
            ' its own total. If the measurement matches none of the cases, w_Magnitud stays empty
            ' and the later column lookups that use it fail.
            Case "30", "31", "61", "62", "63"
                w_Magnitud = "CampoC"


                Dim Maximetro_P1_A As Long
                Dim Maximetro_P2_A As Long
                Dim Maximetro_P3_A As Long
                Dim Maximetro_P4_A As Long
                Dim Maximetro_P5_A As Long
                Dim Maximetro_P6_A As Long

                Maximetro_P1_A = w_Activa1
                Maximetro_P2_A = w_Activa2
                Maximetro_P3_A = w_Activa3
                Maximetro_P4_A = w_Activa4
                Maximetro_P5_A = w_Activa5
                Maximetro_P6_A = w_Activa6

                w_Activa1 = Maximetro_P1_A
                w_Activa2 = Maximetro_P2_A
                w_Activa3 = Maximetro_P3_A
                w_Activa4 = Maximetro_P4_A
                w_Activa5 = Maximetro_P5_A
                w_Activa6 = Maximetro_P6_A

                Dim Maximetro_P1_R As Long
                Dim Maximetro_P2_R As Long
                Dim Maximetro_P3_R As Long
                Dim Maximetro_P4_R As Long
                Dim Maximetro_P5_R As Long
                Dim Maximetro_P6_R As Long

                Maximetro_P1_R = w_Reactiva1
                Maximetro_P2_R = w_Reactiva2
                Maximetro_P3_R = w_Reactiva3
                Maximetro_P4_R = w_Reactiva4
                Maximetro_P5_R = w_Reactiva5
                Maximetro_P6_R = w_Reactiva6

                w_Reactiva1 = Maximetro_P1_R
                w_Reactiva2 = Maximetro_P2_R
                w_Reactiva3 = Maximetro_P3_R
                w_Reactiva4 = Maximetro_P4_R
                w_Reactiva5 = Maximetro_P5_R
                w_Reactiva6 = Maximetro_P6_R

        End Select

        Dim DesdeFechaPerfilado As String
        Dim HastaFechaPerfilado As String

        Dim Tabla = ""

        ' The dates are turned into text here and back into Date when passed on, so both steps use
        ' the current culture's date format.
        DesdeFechaPerfilado = desdeFecha
        HastaFechaPerfilado = hastaFecha

        ' The first table is tried first and the second only when the first lacks coefficients for
        ' some day. Tabla is left holding the table that succeeded, and the hourly query below
        ' reads from that same table.
        For esProv = 1 To 2
            If esProv = 1 Then
                Tabla = "PerfilesREE"
            ElseIf esProv = 2 Then
                Tabla = "PerfilesREEIniciales"
            End If
            ErrCoeficientesOK = ObtenerCoeficientesAcumulados(w_Magnitud, HastaFechaPerfilado, DesdeFechaPerfilado, Tarifa, calendario, Tabla, bPerfilar30en6P)
            If ErrCoeficientesOK IsNot Nothing Then
                Exit For
            End If
        Next

        ' Neither table covered every day in the range, so the user is told and no profile is
        ' returned.
        If ErrCoeficientesOK Is Nothing Then
            PerfilarFactura = Nothing
            MessageBox.Show("No hay coeficientes de perfilado para las fechas indicadas", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Function
        End If

        Dim tPerfil As New DataTable
        ' Day, month and year are joined as dd/mm/yyyy (style 103) so they can be compared with
        ' the date parameters. Ordering by date, hour and descending epoca keeps each day's rows
        ' together in hour order, which the grouping loop below needs.
        Dim cmdPerfil As New SqlCommand("Select * from " & Tabla & " where empresa= @empresa and CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) >= @desde and CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) <= @hasta order by año,mes,dia,hora,epoca desc", db)
        cmdPerfil.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
        cmdPerfil.Parameters.Add("@desde", SqlDbType.DateTime).Value = desdeFecha
        cmdPerfil.Parameters.Add("@hasta", SqlDbType.DateTime).Value = hastaFecha
        Dim adpPerfil As New SqlDataAdapter(cmdPerfil)
        adpPerfil.Fill(tPerfil)
        ' No profile rows in the range leaves nothing to spread.
        If tPerfil.Rows.Count = 0 Then
            PerfilarFactura = Nothing
            Exit Function
        End If
        Dim Indice_Perfil As Integer
        Indice_Perfil = 0
        ' Outer loop: each pass handles one day. The inner loop moves Indice_Perfil forward, so
        ' when the outer loop tests it again it already points at the first row of the next day.
        Do While Indice_Perfil <= tPerfil.Rows.Count - 1
            ' Clear the hour slots so values from the previous day do not leak into this day's
            ' row.
            For l = 1 To 25
                Perfil_IA(l) = 0
                Perfil_IR(l) = 0
            Next
            Dim w_Dia_Fic As Integer
            Dim w_Mes_Fic As Integer
            Dim w_Año_Fic As Integer
            Dim w_Fecha_Fic As Date
            w_Dia_Fic = tPerfil.Rows(Indice_Perfil).Item("dia")
            w_Mes_Fic = tPerfil.Rows(Indice_Perfil).Item("Mes")
            w_Año_Fic = tPerfil.Rows(Indice_Perfil).Item("Año")
            ' The date is built as day/month/year text and converted with the current culture's
            ' rules.
            w_Fecha_Fic = tPerfil.Rows(Indice_Perfil).Item("dia") & "/" & tPerfil.Rows(Indice_Perfil).Item("Mes") & "/" & tPerfil.Rows(Indice_Perfil).Item("Año")
            Dim esDiaCambioHorario As Boolean = False
            ' October has 31 days, so a Sunday after the 24th is the month's last Sunday. This
            ' flags that day for the hour shift below.
            If w_Fecha_Fic.Month = 10 AndAlso w_Fecha_Fic.Day > 24 AndAlso w_Fecha_Fic.DayOfWeek = DayOfWeek.Sunday Then
                esDiaCambioHorario = True
            End If
            ' Inner loop: consumes rows while their day number equals this day's, and leaves at
            ' the first row of another day.
            Do While Indice_Perfil <= tPerfil.Rows.Count - 1
                If tPerfil.Rows(Indice_Perfil).Item("Dia") = w_Dia_Fic Then
                    Dim Hora As Integer
                    Dim EPoca As String
                    EPoca = tPerfil.Rows(Indice_Perfil).Item("Epoca")
                    ' On the flagged October day, and only with the first profile table, rows with
                    ' epoca "0" move up one hour. Rows with epoca "1" stay where they are. For
                    ' example hour 3 with epoca "0" becomes 4, which is how the day reaches hour
                    ' 25.
                    Hora = tPerfil.Rows(Indice_Perfil).Item("Hora") + IIf(esDiaCambioHorario And Tabla = "PerfilesREE", 1 - EPoca, 0)
                    Dim HorPer As Integer
                    ' Looks up this hour's tariff period in CalendarioHoras. That is one database
                    ' query for every profile row.
                    HorPer = HoraPeriodo(w_Dia_Fic, Hora, Tarifa, tPerfil.Rows(Indice_Perfil).Item("Año"), tPerfil.Rows(Indice_Perfil).Item("Mes"), calendario)
                    ' The tariff name is normalised by dropping dots, spaces and "N", so "3.0 A"
                    ' and "N3.0A" both become "30A". With the six-period flag, weekend days always
                    ' move the period up by 3 and weekdays move only when esFestivo says so;
                    ' period 1 on a Sunday becomes 4. ObtenerCoeficientesAcumulados applies the
                    ' same shift when Tarifa is 30, so the sums line up.
                    If NombreTarifa.Replace(".", "").Replace(" ", "").Replace("N", "") = "30A" Then
                        If bPerfilar30en6P Then
                            If w_Fecha_Fic.DayOfWeek <> DayOfWeek.Sunday AndAlso w_Fecha_Fic.DayOfWeek <> DayOfWeek.Saturday Then
                                If esFestivo(w_Fecha_Fic, calendario) Then
                                    HorPer = HorPer + 3
                                End If
                            Else
                                HorPer = HorPer + 3
                            End If
                        End If
                    End If
                    ' This hour's coefficient, read from the column chosen by the measurement and
                    ' meter type.
                    Dim Defectuoso As Double = tPerfil.Rows(Indice_Perfil).Item(If(w_Magnitud Is Nothing, "", w_Magnitud))
                    ' The period picks which regrouped total and which coefficient sum apply. A
                    ' period outside 1 to 6 matches no case and leaves the previous hour's values
                    ' in place.
                    Select Case HorPer
                        Case 1
                            Consumo_Acumulado_A = w_Activa1
                            Consumo_Acumulado_R = w_Reactiva1
                            w_Coeficiente = ErrCoeficientesOK(1)
                        Case 2
                            Consumo_Acumulado_A = w_Activa2
                            Consumo_Acumulado_R = w_Reactiva2
                            w_Coeficiente = ErrCoeficientesOK(2)
                        Case 3
                            Consumo_Acumulado_A = w_Activa3
                            Consumo_Acumulado_R = w_Reactiva3
                            w_Coeficiente = ErrCoeficientesOK(3)
                        Case 4
                            Consumo_Acumulado_A = w_Activa4
                            Consumo_Acumulado_R = w_Reactiva4
                            w_Coeficiente = ErrCoeficientesOK(4)
                        Case 5
                            Consumo_Acumulado_A = w_Activa5
                            Consumo_Acumulado_R = w_Reactiva5
                            w_Coeficiente = ErrCoeficientesOK(5)
                        Case 6
                            Consumo_Acumulado_A = w_Activa6
                            Consumo_Acumulado_R = w_Reactiva6
                            w_Coeficiente = ErrCoeficientesOK(6)
                    End Select
                    ' A zero sum for the period would divide by zero. Profiling stops here, and
                    ' the outer check below ends the whole run, keeping only the days already
                    ' stored.
                    If w_Coeficiente = 0 Then
                        Exit Do
                    End If
                    ' Worked example: period total 1000, hour coefficient 0.002 and period sum 0.5
                    ' give 1000 × 0.002 / 0.5 = 4 for this hour, plus any remainder carried from
                    ' the previous hour.
                    w_Diferencia_A = RoundSys(Consumo_Acumulado_A * Defectuoso / w_Coeficiente, 8) + w_Diferencia_A_Aux
                    Dim Dif2dec_A As Double
                    Dif2dec_A = RoundSys(w_Diferencia_A, 8)
                    ' Whatever the rounding of this hour's value removes is kept and added to the
                    ' next hour.
                    w_Diferencia_A_Aux = w_Diferencia_A - Dif2dec_A
                    w_Diferencia_R = RoundSys(Consumo_Acumulado_R * Defectuoso / w_Coeficiente, 8) + w_Diferencia_R_Aux
                    Dim Dif2dec_R As Double
                    Dif2dec_R = RoundSys(w_Diferencia_R, 8)
                    w_Diferencia_R_Aux = w_Diferencia_R - Dif2dec_R
                    If w_Mes_Fic = 10 Then
                        If Dia_Que_Baja_Hora(w_Año_Fic, w_Mes_Fic) = w_Dia_Fic Then
                            Perfil_IA(Hora) = Dif2dec_A
                            Perfil_IR(Hora) = Dif2dec_R
                        Else
                            Perfil_IA(Hora) = Dif2dec_A
                            Perfil_IR(Hora) = Dif2dec_R
                        End If
                    Else
                        If w_Mes_Fic = 3 Then
                            ' On the last Sunday of March, a row with epoca "1" at hour 3 is added
                            ' into hour 2 rather than written to hour 3, so the hour that does not
                            ' exist that day is folded into the one before it.
                            If Dia_Que_Adelanta_Hora(w_Año_Fic, w_Mes_Fic) = w_Dia_Fic And EPoca = "1" And Hora = 3 Then
                                Perfil_IA(Hora - 1) = Perfil_IA(Hora - 1) + Dif2dec_A
                                Perfil_IR(Hora - 1) = Perfil_IR(Hora - 1) + Dif2dec_R
                            Else
                                Perfil_IA(Hora) = Dif2dec_A
                                Perfil_IR(Hora) = Dif2dec_R
                            End If
                        Else
                            Perfil_IA(Hora) = Dif2dec_A
                            Perfil_IR(Hora) = Dif2dec_R
                        End If
                    End If
                Else
                    Exit Do
                End If
                Indice_Perfil += 1
            Loop
            ' Carries the inner loop's zero-coefficient stop out to the day loop, so the current
            ' day is not stored.
            If w_Coeficiente = 0 Then
                Exit Do
            End If
            ' Stores the finished day as a new row of dtPerfilado. Only the active array ends up
            ' in the row.
            GuardarPerfiladoEnDataTable(Cliente, w_Agregacion, NumeroFactura, Tarifa, NombreTarifa, Perfil_IA, Perfil_IR, DesdeFechaPerfilado, HastaFechaPerfilado, w_Año_Fic, w_Mes_Fic, w_Dia_Fic)
            ' Lets the window process pending events during a long run over many days.
            Application.DoEvents()
        Loop
        tPerfil = Nothing
        ' The table may hold fewer days than the range when a zero coefficient sum ended the run
        ' early.
        PerfilarFactura = dtPerfilado
        Exit Function

' Shows the error text and resumes at the statement after the one that failed.
ErrorHandler:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next


    End Function

    ''' <summary>
    ''' Same hourly spreading as PerfilarFactura, but it reads profiles from dbNew filtered by
    ''' Grupo. Periods come from the passed calendar table instead of a query per hour, and the
    ''' invoice number is kept as text. It has no weekend or holiday shift for the six-period case.
    ''' It returns Nothing on a blank code, on missing coefficients, on an empty range or after any
    ''' error, without showing a message for missing coefficients.
    ''' </summary>
    Public Function PerfilarFacturaNuevo(Cliente As Long, w_Agregacion As String, w_Activa1 As Long, w_Activa2 As Long, w_Activa3 As Long, w_Activa4 As Long, w_Activa5 As Long, w_Activa6 As Long, w_Reactiva1 As Long, w_Reactiva2 As Long, w_Reactiva3 As Long, w_Reactiva4 As Long, w_Reactiva5 As Long, w_Reactiva6 As Long, Tarifa As Integer, desdeFecha As Date, hastaFecha As Date, NombreTarifa As String, NumeroFactura As String, dtcalendario As DataTable) As DataTable

        Dim Consumo_Acumulado_A As Long
        Dim Consumo_Acumulado_R As Long
        Dim w_Coeficiente As Double
        Dim w_Diferencia_A As Double
        Dim w_Diferencia_R As Double
        Dim w_Diferencia_A_Aux As Double
        Dim w_Diferencia_R_Aux As Double

        Dim w_Activa1_Aux As Long
        Dim w_Activa2_Aux As Long
        Dim w_Activa3_Aux As Long
        Dim w_Activa4_Aux As Long
        Dim w_Activa5_Aux As Long
        Dim w_Activa6_Aux As Long

        Dim w_Reactiva1_Aux As Long
        Dim w_Reactiva2_Aux As Long
        Dim w_Reactiva3_Aux As Long
        Dim w_Reactiva4_Aux As Long
        Dim w_Reactiva5_Aux As Long
        Dim w_Reactiva6_Aux As Long

        ' Factura is a String column here, matching the String invoice number of this variant.
        dtPerfilado = New DataTable
        dtPerfilado.Columns.Add("Cliente", Type.GetType("System.Int32"))
        dtPerfilado.Columns.Add("Factura", Type.GetType("System.String"))
        dtPerfilado.Columns.Add("Año", Type.GetType("System.Int16"))
        dtPerfilado.Columns.Add("Mes", Type.GetType("System.Int16"))
        dtPerfilado.Columns.Add("Dia", Type.GetType("System.Int16"))
        For i As Integer = 1 To 25
            dtPerfilado.Columns.Add("ConsumoH" & i, Type.GetType("System.Double"))
        Next

        Dim w_Magnitud As String = ""

        Dim ErrCoeficientesOK As Object = Nothing

        Dim Perfil_IA(25) As Double
        Dim Perfil_IR(25) As Double


        ' Any exception shows a message and jumps to the label at the end, so the function returns
        ' its default value, Nothing.
        Try


            If Trim(w_Agregacion) = "" Then
                PerfilarFacturaNuevo = Nothing
                Exit Function
            End If

            Dim w_Medida_calculada As String
            Dim w_Tipo_Maximetro As String

            ' Zero-based Substring at 11 and 13 reads the same measurement and meter-type
            ' characters as Mid at 12 and 14 in PerfilarFactura. Unlike Mid, it throws if the code
            ' is shorter than 15 characters.
            w_Medida_calculada = w_Agregacion.Substring(11, 2)
            w_Tipo_Maximetro = w_Agregacion.Substring(13, 2)

            Select Case w_Medida_calculada
                Case "2A", "21"
                    Select Case w_Tipo_Maximetro
                        Case "E1"
                            w_Magnitud = "CoeficienteA"
                            Dim Maximetro_E1_A As Long
                            Maximetro_E1_A = w_Activa1 + w_Activa2 + w_Activa3 + w_Activa4 + w_Activa5 + w_Activa6
                            w_Activa1 = 0
                            w_Activa2 = Maximetro_E1_A
                            w_Activa3 = 0
                            w_Activa4 = 0
                            w_Activa5 = 0
                            w_Activa6 = 0
                            Dim Maximetro_E1_R As Long
                            Maximetro_E1_R = w_Reactiva1 + w_Reactiva2 + w_Reactiva3 + w_Reactiva4 + w_Reactiva5 + w_Reactiva6
                            w_Reactiva1 = 0
                            w_Reactiva2 = Maximetro_E1_R
                            w_Reactiva3 = 0
                            w_Reactiva4 = 0
                            w_Reactiva5 = 0
                            w_Reactiva6 = 0
                        Case "E2"
                            w_Magnitud = "CoeficienteB"
                            Dim Maximetro_P1_A As Long
                            Dim Maximetro_Resto_A As Long

                            Maximetro_P1_A = w_Activa1
                            Maximetro_Resto_A = w_Activa2 + w_Activa3 + w_Activa4 + w_Activa5 + w_Activa6
                            w_Activa1 = Maximetro_P1_A
                            w_Activa2 = 0
                            w_Activa3 = Maximetro_Resto_A
                            w_Activa4 = 0
                            w_Activa5 = 0
                            w_Activa6 = 0

                            Dim Maximetro_P1_R As Long
                            Dim Maximetro_Resto_R As Long
                            Maximetro_P1_R = w_Reactiva1
                            Maximetro_Resto_R = w_Reactiva2 + w_Reactiva3 + w_Reactiva4 + w_Reactiva5 + w_Reactiva6
                            w_Reactiva1 = Maximetro_P1_R
                            w_Reactiva2 = 0
                            w_Reactiva3 = Maximetro_Resto_R
                            w_Reactiva4 = 0
                            w_Reactiva5 = 0
                            w_Reactiva6 = 0
                        ' Active totals are paired as 1+4, 2+5 and 3+6 into slots 1 to 3; for
                        ' example 10, 20, 30, 1, 2, 3 becomes 11, 22, 33, 0, 0, 0. Reactive totals
                        ' still use the slot 1 and rest-into-slot-3 grouping.
                        Case "E3"
                            w_Magnitud = "CoeficienteD"

                            Dim Maximetro_P1_A As Long
                            Dim Maximetro_P2_A As Long
                            Dim Maximetro_P3_A As Long
                            Maximetro_P1_A = w_Activa1 + w_Activa4
                            Maximetro_P2_A = w_Activa2 + w_Activa5
                            Maximetro_P3_A = w_Activa3 + w_Activa6
                            w_Activa1 = Maximetro_P1_A
                            w_Activa2 = Maximetro_P2_A
                            w_Activa3 = Maximetro_P3_A
                            w_Activa4 = 0
                            w_Activa5 = 0
                            w_Activa6 = 0

                            Dim Maximetro_P1_R As Long
                            Dim Maximetro_Resto_R As Long
                            Maximetro_P1_R = w_Reactiva1
                            Maximetro_Resto_R = w_Reactiva2 + w_Reactiva3 + w_Reactiva4 + w_Reactiva5 + w_Reactiva6
                            w_Reactiva1 = Maximetro_P1_R
                            w_Reactiva2 = 0
                            w_Reactiva3 = Maximetro_Resto_R
                            w_Reactiva4 = 0
                            w_Reactiva5 = 0
                            w_Reactiva6 = 0


                    End Select

                Case "30", "31", "61", "62", "63"
                    w_Magnitud = "CoeficienteC"


                    Dim Maximetro_P1_A As Long
                    Dim Maximetro_P2_A As Long
                    Dim Maximetro_P3_A As Long
                    Dim Maximetro_P4_A As Long
                    Dim Maximetro_P5_A As Long
                    Dim Maximetro_P6_A As Long

                    Maximetro_P1_A = w_Activa1
                    Maximetro_P2_A = w_Activa2
                    Maximetro_P3_A = w_Activa3
                    Maximetro_P4_A = w_Activa4
                    Maximetro_P5_A = w_Activa5
                    Maximetro_P6_A = w_Activa6

                    w_Activa1 = Maximetro_P1_A
                    w_Activa2 = Maximetro_P2_A
                    w_Activa3 = Maximetro_P3_A
                    w_Activa4 = Maximetro_P4_A
                    w_Activa5 = Maximetro_P5_A
                    w_Activa6 = Maximetro_P6_A

                    Dim Maximetro_P1_R As Long
                    Dim Maximetro_P2_R As Long
                    Dim Maximetro_P3_R As Long
                    Dim Maximetro_P4_R As Long
                    Dim Maximetro_P5_R As Long
                    Dim Maximetro_P6_R As Long

                    Maximetro_P1_R = w_Reactiva1
                    Maximetro_P2_R = w_Reactiva2
                    Maximetro_P3_R = w_Reactiva3
                    Maximetro_P4_R = w_Reactiva4
                    Maximetro_P5_R = w_Reactiva5
                    Maximetro_P6_R = w_Reactiva6

                    w_Reactiva1 = Maximetro_P1_R
                    w_Reactiva2 = Maximetro_P2_R
                    w_Reactiva3 = Maximetro_P3_R
                    w_Reactiva4 = Maximetro_P4_R
                    w_Reactiva5 = Maximetro_P5_R
                    w_Reactiva6 = Maximetro_P6_R

            End Select

            Dim DesdeFechaPerfilado As String
            Dim HastaFechaPerfilado As String

            Dim Tabla = ""

            DesdeFechaPerfilado = desdeFecha
            HastaFechaPerfilado = hastaFecha

            ' Tries the first profile table, then the second, and keeps the one whose coefficients
            ' covered every calendar date in the range.
            For esProv = 1 To 2
                If esProv = 1 Then
                    Tabla = "PerfilHorarioSistema"
                ElseIf esProv = 2 Then
                    Tabla = "PerfilHorarioSistemaInicial"
                End If
                ErrCoeficientesOK = ObtenerCoeficientesAcumuladosNuevo(w_Magnitud, HastaFechaPerfilado, DesdeFechaPerfilado, Tarifa, dtcalendario, Tabla)
                If ErrCoeficientesOK IsNot Nothing Then
                    Exit For
                End If
            Next

            ' Returns Nothing silently here, unlike PerfilarFactura, which shows a message in this
            ' case.
            If ErrCoeficientesOK Is Nothing Then
                PerfilarFacturaNuevo = Nothing
                Exit Function
            End If

            Dim tPerfil As New DataTable
            ' Rows are keyed by the FechaCoeficiente date column and sorted by date, hour and
            ' descending epoca, so each day's rows are contiguous.
            Dim cmdPerfil As New SqlCommand("select * from " & Tabla & " where entorno= @entorno and FechaCoeficiente >= @desde  and FechaCoeficiente <= @hasta order by FechaCoeficiente, HORA ,epoca desc", dbNew)
            cmdPerfil.Parameters.Add("@entorno", SqlDbType.NVarChar).Value = Grupo
            cmdPerfil.Parameters.Add("@desde", SqlDbType.DateTime).Value = desdeFecha
            cmdPerfil.Parameters.Add("@hasta", SqlDbType.DateTime).Value = hastaFecha
            Dim adpPerfil As New SqlDataAdapter(cmdPerfil)
            adpPerfil.Fill(tPerfil)
            If tPerfil.Rows.Count = 0 Then
                PerfilarFacturaNuevo = Nothing
                Exit Function
            End If
            Dim Indice_Perfil As Integer
            Indice_Perfil = 0
            Do While Indice_Perfil <= tPerfil.Rows.Count - 1
                For l = 1 To 25
                    Perfil_IA(l) = 0
                    Perfil_IR(l) = 0
                Next
                Dim w_Dia_Fic As Integer
                Dim w_Mes_Fic As Integer
                Dim w_Año_Fic As Integer
                Dim w_Fecha_Fic As Date
                ' The day is taken straight from the stored date, so no text-to-date conversion is
                ' involved.
                w_Fecha_Fic = tPerfil.Rows(Indice_Perfil).Item("FechaCoeficiente")
                w_Dia_Fic = w_Fecha_Fic.Day
                w_Mes_Fic = w_Fecha_Fic.Month
                w_Año_Fic = w_Fecha_Fic.Year
                Dim esDiaCambioHorario As Boolean = False
                If w_Fecha_Fic.Month = 10 AndAlso w_Fecha_Fic.Day > 24 AndAlso w_Fecha_Fic.DayOfWeek = DayOfWeek.Sunday Then
                    esDiaCambioHorario = True
                End If
                Do While Indice_Perfil <= tPerfil.Rows.Count - 1
                    ' Rows are grouped by comparing the full date, not only the day number.
                    If tPerfil.Rows(Indice_Perfil).Item("FechaCoeficiente") = w_Fecha_Fic Then
                        Dim Hora As Integer
                        Dim EPoca As String
                        EPoca = tPerfil.Rows(Indice_Perfil).Item("Epoca")
                        ' Same October epoca shift as PerfilarFactura, applied only with the first
                        ' profile table.
                        Hora = tPerfil.Rows(Indice_Perfil).Item("Hora") + IIf(esDiaCambioHorario And Tabla = "PerfilHorarioSistema", 1 - EPoca, 0)
                        Dim HorPer As Integer

                        Dim dv As DataView
                        Dim ContadorHora As Integer
                        ' Period 2 is the default when the calendar is empty, has no row for this
                        ' date, or holds no value for this hour.
                        HorPer = 2
                        If dtcalendario.Rows.Count > 0 Then
                            ContadorHora = 0
                            dv = dtcalendario.DefaultView
                            ' The date is joined into the filter as text, so matching depends on
                            ' its string form agreeing with the Fecha column. Only the first
                            ' filtered row is read.
                            dv.RowFilter = "Fecha = '" & w_Fecha_Fic & "'"
                            ' When no calendar row matches, indexing the view throws. The message
                            ' is shown and HorPer stays at 2, so profiling carries on with the
                            ' default period.
                            Try
                                If Not dv(ContadorHora).Item("Hora" & Hora & "") Is DBNull.Value Then
                                    HorPer = dv(ContadorHora).Item("Hora" & Hora & "")
                                End If
                            Catch ex As Exception
                                MessageBox.Show(Err.Description, "Welnerio")
                            End Try
                        End If
                        dv = Nothing
                        HorPer = HorPer
                        ' The hour's coefficient from the column chosen by measurement and meter
                        ' type.
                        Dim Defectuoso As Double = tPerfil.Rows(Indice_Perfil).Item(If(w_Magnitud Is Nothing, "", w_Magnitud))
                        Select Case HorPer
                            Case 1
                                Consumo_Acumulado_A = w_Activa1
                                Consumo_Acumulado_R = w_Reactiva1
                                w_Coeficiente = ErrCoeficientesOK(1)
                            Case 2
                                Consumo_Acumulado_A = w_Activa2
                                Consumo_Acumulado_R = w_Reactiva2
                                w_Coeficiente = ErrCoeficientesOK(2)
                            Case 3
                                Consumo_Acumulado_A = w_Activa3
                                Consumo_Acumulado_R = w_Reactiva3
                                w_Coeficiente = ErrCoeficientesOK(3)
                            Case 4
                                Consumo_Acumulado_A = w_Activa4
                                Consumo_Acumulado_R = w_Reactiva4
                                w_Coeficiente = ErrCoeficientesOK(4)
                            Case 5
                                Consumo_Acumulado_A = w_Activa5
                                Consumo_Acumulado_R = w_Reactiva5
                                w_Coeficiente = ErrCoeficientesOK(5)
                            Case 6
                                Consumo_Acumulado_A = w_Activa6
                                Consumo_Acumulado_R = w_Reactiva6
                                w_Coeficiente = ErrCoeficientesOK(6)
                        End Select
                        If w_Coeficiente = 0 Then
                            Exit Do
                        End If
                        ' Same period total × hour coefficient ÷ period sum formula, with rounding
                        ' remainders carried to the next hour.
                        w_Diferencia_A = RoundSys(Consumo_Acumulado_A * Defectuoso / w_Coeficiente, 8) + w_Diferencia_A_Aux
                        Dim Dif2dec_A As Double
                        Dif2dec_A = RoundSys(w_Diferencia_A, 8)
                        w_Diferencia_A_Aux = w_Diferencia_A - Dif2dec_A
                        w_Diferencia_R = RoundSys(Consumo_Acumulado_R * Defectuoso / w_Coeficiente, 8) + w_Diferencia_R_Aux
                        Dim Dif2dec_R As Double
                        Dif2dec_R = RoundSys(w_Diferencia_R, 8)
                        w_Diferencia_R_Aux = w_Diferencia_R - Dif2dec_R
                        If w_Mes_Fic = 10 Then
                            If Dia_Que_Baja_Hora(w_Año_Fic, w_Mes_Fic) = w_Dia_Fic Then
                                Perfil_IA(Hora) = Dif2dec_A
                                Perfil_IR(Hora) = Dif2dec_R
                            Else
                                Perfil_IA(Hora) = Dif2dec_A
                                Perfil_IR(Hora) = Dif2dec_R
                            End If
                        Else
                            If w_Mes_Fic = 3 Then
                                ' On the last Sunday of March the epoca "1" hour-3 row is folded
                                ' into hour 2.
                                If Dia_Que_Adelanta_Hora(w_Año_Fic, w_Mes_Fic) = w_Dia_Fic And EPoca = "1" And Hora = 3 Then
                                    Perfil_IA(Hora - 1) = Perfil_IA(Hora - 1) + Dif2dec_A
                                    Perfil_IR(Hora - 1) = Perfil_IR(Hora - 1) + Dif2dec_R
                                Else
                                    Perfil_IA(Hora) = Dif2dec_A
                                    Perfil_IR(Hora) = Dif2dec_R
                                End If
                            Else
                                Perfil_IA(Hora) = Dif2dec_A
                                Perfil_IR(Hora) = Dif2dec_R
                            End If
                        End If
                    Else
                        Exit Do
                    End If
                    Indice_Perfil += 1
                Loop
                If w_Coeficiente = 0 Then
                    Exit Do
                End If
                ' Each finished day becomes one dtPerfilado row with the invoice number as text.
                GuardarPerfiladoEnDataTableNuevo(Cliente, w_Agregacion, NumeroFactura, Tarifa, NombreTarifa, Perfil_IA, Perfil_IR, DesdeFechaPerfilado, HastaFechaPerfilado, w_Año_Fic, w_Mes_Fic, w_Dia_Fic)
                Application.DoEvents()
            Loop
            tPerfil = Nothing
            PerfilarFacturaNuevo = dtPerfilado
        Catch ex As Exception
            MessageBox.Show(Err.Description, "Welnerio")
            GoTo ErrorHandler
        End Try

        Exit Function

ErrorHandler:
    End Function

    ''' <summary>
    ''' Turns an XML string into an object with the given XmlSerializer. The string is written into
    ''' a memory stream and read back, and the declared return type is Object.
    ''' </summary>
    Public Function Deserialize(Serializer As Xml.Serialization.XmlSerializer, xmlString As String)
        Try
            Dim theObject As Object = Nothing
            ' A null, empty or whitespace-only string skips deserialization and returns Nothing.
            If Not String.IsNullOrWhiteSpace(xmlString) Then
                Dim _StringBuilder As New MemoryStream
                ' The writer and the reader both use UTF-16 (Encoding.Unicode), so the text read
                ' back is exactly the text written.
                Dim _StringWriter As New StreamWriter(_StringBuilder, Encoding.Unicode)
                _StringWriter.Write(xmlString)
                _StringWriter.Flush()
                _StringBuilder.Position = 0
                Dim _XmlStringReader As New StreamReader(_StringBuilder, Encoding.Unicode)
                theObject = Serializer.Deserialize(_XmlStringReader)
                _XmlStringReader.Dispose()
                _StringWriter.Dispose()
                _StringBuilder.Dispose()
            End If
            Deserialize = theObject
            Exit Function
        Catch ex As Exception
            ' Exceptions, including malformed XML, are rethrown unchanged to the caller.
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Sums the chosen coefficient column per tariff period (1 to 6) over every calendar date in
    ''' the range, using the passed calendar table for the hour-to-period map. It returns Nothing if
    ''' any date has no profile rows in TablaPerfiles or if an error occurs, which is what sends the
    ''' caller to its second table.
    ''' </summary>
    Private Function ObtenerCoeficientesAcumuladosNuevo(ByVal w_Tipo_Coeficiente As String, ByVal FechaFinalPerfilado As Date, ByVal FechaInicioPerfilado As Date, ByVal Tarifa As Integer, dtCalendario As DataTable, TablaPerfiles As String) As Object

        Try

            ' Index 0 is left unused; slots 1 to 6 hold the sums for periods 1 to 6.
            Dim Coeficientes(6)
            Dim i As Integer
            Dim Ta1 As New DataTable
            Dim Ta2 As New DataTable

            For i = 1 To 6
                Coeficientes(i) = 0
            Next

            Dim dr() As DataRow
            ' Keeps only the calendar rows for this tariff inside the range. The dates are joined
            ' into the filter as text, so the comparison depends on their string form.
            dr = dtCalendario.Select("Tarifa = " & Tarifa & " and Fecha >= '" & FechaInicioPerfilado & "' and Fecha <= '" & FechaFinalPerfilado & "'")
            Dim dtCalendarioFiltrado As DataTable
            dtCalendarioFiltrado = dtCalendario.Clone
            For Each Fila As DataRow In dr
                dtCalendarioFiltrado.ImportRow(Fila)
            Next

            ' One query per calendar date. A calendar with no dates in the range leaves every sum
            ' at zero, which later stops profiling at the zero check.
            For ContadorFechas = 0 To dtCalendarioFiltrado.Rows.Count - 1
                Dim Ta4 As New SqlCommand("select * from " & TablaPerfiles & " where entorno= @entorno and FechaCoeficiente = @fecha " & "order by FechaCoeficiente, HORA ,epoca desc", dbNew)
                Ta4.Parameters.Add("@entorno", SqlDbType.NVarChar).Value = Grupo
                Ta4.Parameters.AddWithValue("@fecha", dtCalendarioFiltrado.Rows(ContadorFechas).Item("Fecha"))
                Dim Ta5 As New SqlDataAdapter(Ta4)
                Ta2 = New DataTable
                Ta5.Fill(Ta2)
                ' A date with no profile rows makes the result Nothing and ends the scan.
                If Ta2.Rows.Count = 0 Then
                    Coeficientes = Nothing
                    Exit For
                End If
                Dim IndiceFilas As Integer
                For IndiceFilas = 0 To Ta2.Rows.Count - 1

                    ' Same October shift as in PerfilarFacturaNuevo, applied only to rows from
                    ' PerfilHorarioSistema.
                    Dim Hora As Integer = Ta2.Rows(IndiceFilas).Item("Hora")
                    Dim fechaOperacion As Date = Ta2.Rows(IndiceFilas).Item("FechaCoeficiente")
                    ' Matches the hour shift in PerfilarFacturaNuevo so coefficients land in the
                    ' same periods there and here; epoca "0" at hour 3 counts as hour 4.
                    If TablaPerfiles = "PerfilHorarioSistema" AndAlso fechaOperacion.Month = 10 AndAlso fechaOperacion.Day > 24 AndAlso fechaOperacion.DayOfWeek = DayOfWeek.Sunday Then
                        Hora = Hora + 1 - CInt(Ta2.Rows(IndiceFilas).Item("Epoca"))
                    End If
                    ' The date's HourN column names the period, and the six checks add the
                    ' coefficient to that one slot. A period outside 1 to 6 adds nothing.
                    If dtCalendarioFiltrado.Rows(ContadorFechas).Item("Hora" & Hora & "") = 1 Then
                        Coeficientes(1) = Coeficientes(1) + Ta2.Rows(IndiceFilas).Item(w_Tipo_Coeficiente)
                    End If
                    If dtCalendarioFiltrado.Rows(ContadorFechas).Item("Hora" & Hora & "") = 2 Then
                        Coeficientes(2) = Coeficientes(2) + Ta2.Rows(IndiceFilas).Item(w_Tipo_Coeficiente)
                    End If
                    If dtCalendarioFiltrado.Rows(ContadorFechas).Item("Hora" & Hora & "") = 3 Then
                        Coeficientes(3) = Coeficientes(3) + Ta2.Rows(IndiceFilas).Item(w_Tipo_Coeficiente)
                    End If
                    If dtCalendarioFiltrado.Rows(ContadorFechas).Item("Hora" & Hora & "") = 4 Then
                        Coeficientes(4) = Coeficientes(4) + Ta2.Rows(IndiceFilas).Item(w_Tipo_Coeficiente)
                    End If
                    If dtCalendarioFiltrado.Rows(ContadorFechas).Item("Hora" & Hora & "") = 5 Then
                        Coeficientes(5) = Coeficientes(5) + Ta2.Rows(IndiceFilas).Item(w_Tipo_Coeficiente)
                    End If
                    If dtCalendarioFiltrado.Rows(ContadorFechas).Item("Hora" & Hora & "") = 6 Then
                        Coeficientes(6) = Coeficientes(6) + Ta2.Rows(IndiceFilas).Item(w_Tipo_Coeficiente)
                    End If

                Next
            Next

            Ta1 = Nothing
            Ta2 = Nothing

            ObtenerCoeficientesAcumuladosNuevo = Coeficientes
            Exit Function

        Catch ex As Exception
            MessageBox.Show(Err.Description, "Welnerio")
            GoTo ErrorHandler
        End Try
ErrorHandler:

    End Function

    ''' <summary>
    ''' Appends one day to dtPerfilado, with the invoice stored as text. It needs the table built by
    ''' PerfilarFacturaNuevo, and only the active array is written.
    ''' </summary>
    Private Sub GuardarPerfiladoEnDataTableNuevo(ByVal Cliente As Long, Agregacion As String, ByVal Factura As String, ByVal Tarifa As Integer, NombreTarifa As String, ByVal w_Registro_A As Double(), ByVal w_Registro_R As Double(), ByVal w_Fecha_Ini As Date, ByVal w_Fecha_Fin As Date, ByVal w_Año As Integer, ByVal w_Mes As Integer, ByVal w_Dia As Integer)
        On Error GoTo ErrorHandler
        Dim Index As Integer

        Dim rowPerfilado As DataRow
        rowPerfilado = dtPerfilado.NewRow
        rowPerfilado("Cliente") = Cliente
        rowPerfilado("Factura") = Factura
        rowPerfilado("Año") = w_Año
        rowPerfilado("Mes") = w_Mes
        rowPerfilado("Dia") = w_Dia

        ' A new row starts with DBNull in every hour column, so each column ends up equal to
        ' w_Registro_A at that index. UBound is 25, so hours 1 to 25 are copied.
        For Index = 1 To UBound(w_Registro_A)
            If rowPerfilado("ConsumoH" & Index) Is DBNull.Value Then
                rowPerfilado("ConsumoH" & Index) = 0
            End If
            rowPerfilado("ConsumoH" & Index) = rowPerfilado("ConsumoH" & Index) + w_Registro_A(Index)
        Next

        dtPerfilado.Rows.Add(rowPerfilado)

        Exit Sub

ErrorHandler:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns True when the CALENDARIO row for this company, calendar and date has day type "F".
    ''' It opens the shared db connection if it is closed and leaves it open.
    ''' </summary>
    Private Function esFestivo(ByVal fecha As Date, ByVal Calendario As Integer) As Boolean
        Dim bFestivo As Boolean = False
        Try

            Dim cmdFestivos As New SqlCommand("SELECT CALE_SER FROM CALENDARIO WHERE CALE_EMP=@empresa AND CALE_CON=" & Calendario & " AND CALE_AÑO=" & fecha.Year & " AND CALE_mES=" & fecha.Month & " AND CALE_DIA=" & fecha.Day & "", db)
            cmdFestivos.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            If db.State <> ConnectionState.Open Then db.Open()
            ' When no row exists, ExecuteScalar returns Nothing and ToString throws. The catch
            ' shows the message and the function returns False.
            Dim TipoDia As String = cmdFestivos.ExecuteScalar.ToString
            If TipoDia = "F" Then
                bFestivo = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
        Return bFestivo
    End Function

    ''' <summary>
    ''' Sums the chosen coefficient column per tariff period over each CalendarioHoras day in the
    ''' range. With tariff 30 and the six-period flag, weekend and holiday hours count toward period
    ''' + 3. It returns Nothing if any day lacks profile rows in TablaPerfiles.
    ''' </summary>
    Private Function ObtenerCoeficientesAcumulados(ByVal w_Tipo_Coeficiente As String, ByVal FechaFinalPerfilado As Date, ByVal FechaInicioPerfilado As Date, ByVal Tarifa As Integer, CalendarioActual As Integer, TablaPerfiles As String, bPerfilar30en6P As Boolean) As Object

        On Error GoTo ErrorHandler


        Dim Coeficientes(6)
        Dim i As Integer
        Dim Ta1 As New DataTable
        Dim Ta2 As New DataTable

        For i = 1 To 6
            Coeficientes(i) = 0
        Next

        ' CalendarioHoras gives, for each day and tariff, the period of each hour in columns Hora1
        ' onward. Dates are compared by rebuilding day/month/year as style 103.
        Dim Ta3 As New SqlCommand("select * from CalendarioHoras where empresa=@empresa and Calendario=" & CalendarioActual & " and CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) >= @desde and CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) <= @hasta and Tarifa=" & Tarifa & " order by año, mes, dia", db)
        Ta3.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
        Ta3.Parameters.Add("@desde", SqlDbType.DateTime).Value = FechaInicioPerfilado
        Ta3.Parameters.Add("@hasta", SqlDbType.DateTime).Value = FechaFinalPerfilado
        Dim Ta6 As New SqlDataAdapter(Ta3)
        Ta6.Fill(Ta1)

        ' One profile query per calendar day. No calendar days in the range returns all-zero sums,
        ' not Nothing.
        For k = 0 To Ta1.Rows.Count - 1
            Dim Ta4 As New SqlCommand("Select * from " & TablaPerfiles & " where empresa=@empresa and año=" & Ta1.Rows(k).Item("año") & " and mes=" & Ta1.Rows(k).Item("mes") & " and dia=" & Ta1.Rows(k).Item("dia") & " order by hora, epoca desc", db)
            Ta4.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim Ta5 As New SqlDataAdapter(Ta4)
            Ta2 = New DataTable
            Ta5.Fill(Ta2)
            ' A day with no profile rows makes this table unusable for the range, so Nothing is
            ' returned and the caller can try its other table.
            If Ta2.Rows.Count = 0 Then
                ObtenerCoeficientesAcumulados = Nothing
                Exit Function
            End If
            For l = 0 To Ta2.Rows.Count - 1
                Dim Hora As Integer
                Dim Periodo As Integer = 2
                ' Only the first profile table gets the October epoca shift, matching
                ' PerfilarFactura.
                If TablaPerfiles = "PerfilesREEIniciales" Then
                    Hora = Ta2.Rows(l).Item("Hora")
                Else
                    '20200225NOREE. Corregir coeficientes inversion horaria
                    Dim fechaOperacion As New Date(Ta2.Rows(l).Item("Año"), Ta2.Rows(l).Item("Mes"), Ta2.Rows(l).Item("Dia"))
                    If fechaOperacion.Month = 10 AndAlso fechaOperacion.Day > 24 AndAlso fechaOperacion.DayOfWeek = DayOfWeek.Sunday Then
                        Hora = Ta2.Rows(l).Item("Hora") + 1 - Ta2.Rows(l).Item("Epoca")
                    Else
                        Hora = Ta2.Rows(l).Item("Hora")
                    End If
                End If
                ' The period comes from this day's calendar column for the shifted hour.
                Periodo = Ta1.Rows(k).Item("Hora" & Hora & "" & "")
                Dim sumar3 As Boolean
                ' Same weekend or holiday shift as PerfilarFactura: a weekday moves only if
                ' esFestivo is True, and Saturday and Sunday always move, so period 2 on a
                ' Saturday is counted as 5.
                If Tarifa = 30 AndAlso bPerfilar30en6P Then
                    Dim fecha As Date = Date.Parse(Ta1.Rows(k).Item("Dia") & "/" & Ta1.Rows(k).Item("Mes") & "/" & Ta1.Rows(k).Item("Año"))
                    If fecha.DayOfWeek <> DayOfWeek.Saturday AndAlso fecha.DayOfWeek <> DayOfWeek.Sunday Then
                        sumar3 = esFestivo(fecha, CalendarioActual)
                    Else
                        sumar3 = True
                    End If
                Else
                    sumar3 = False
                End If
                If sumar3 Then
                    Periodo = Periodo + 3
                End If
                Coeficientes(Periodo) = Coeficientes(Periodo) + Ta2.Rows(l).Item(w_Tipo_Coeficiente)
            Next
        Next

        Ta1 = Nothing
        Ta2 = Nothing

        ObtenerCoeficientesAcumulados = Coeficientes
        Exit Function

' Shows the error and continues with the next statement, so a failing row is skipped and the sums
' are still returned.
ErrorHandler:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Function

    ''' <summary>
    ''' Returns the day number of the month's last Sunday. It walks back from the last day that
    ''' Dias_Mes gives until Weekday reports Sunday. Example: if day 31 is a Tuesday, days 31, 30
    ''' and 29 are checked and 29 is returned.
    ''' </summary>
    Public Function Dia_Que_Adelanta_Hora(ByVal w_Año As Integer, ByVal w_Mes As Integer) As Integer
        Dim DiasMes As Integer
        Dim Dia As Integer
        Dim k As Date
        DiasMes = Dias_Mes(w_Año, w_Mes)
        For Dia = DiasMes To 1 Step -1
            ' The date is built as dd/MM/yyyy text, so CDate reads it correctly only under a
            ' day-first culture.
            k = CDate(Format(Dia, "00") & "/" & Format(w_Mes, "00") & "/" & Format(w_Año, "0000"))
            If Weekday(k, vbSunday) = 1 Then
                Dia_Que_Adelanta_Hora = Dia
                Exit Function
            End If
        Next

        ' Reached only if no day in the loop is a Sunday.
        Dia_Que_Adelanta_Hora = -1

    End Function
    ''' <summary>
    ''' Appends one day to dtPerfilado with an integer invoice number. It needs the table built by
    ''' PerfilarFactura, and each hour column receives the matching w_Registro_A value.
    ''' </summary>
    Private Sub GuardarPerfiladoEnDataTable(ByVal Cliente As Long, Agregacion As String, ByVal Factura As Integer, ByVal Tarifa As Integer, NombreTarifa As String, ByVal w_Registro_A As Double(), ByVal w_Registro_R As Double(), ByVal w_Fecha_Ini As Date, ByVal w_Fecha_Fin As Date, ByVal w_Año As Integer, ByVal w_Mes As Integer, ByVal w_Dia As Integer)
        On Error GoTo ErrorHandler
        Dim Index As Integer

        Dim rowPerfilado As DataRow
        rowPerfilado = dtPerfilado.NewRow
        rowPerfilado("Cliente") = Cliente
        rowPerfilado("Factura") = Factura
        rowPerfilado("Año") = w_Año
        rowPerfilado("Mes") = w_Mes
        rowPerfilado("Dia") = w_Dia

        For Index = 1 To UBound(w_Registro_A)
            If rowPerfilado("ConsumoH" & Index) Is DBNull.Value Then
                rowPerfilado("ConsumoH" & Index) = 0
            End If
            rowPerfilado("ConsumoH" & Index) = rowPerfilado("ConsumoH" & Index) + w_Registro_A(Index)
        Next

        dtPerfilado.Rows.Add(rowPerfilado)

        Exit Sub

ErrorHandler:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Sub
    ''' <summary>
    ''' Builds the aggregation code for a subscriber from the tariff text on their record. Returns
    ''' an empty string when the subscriber is not found.
    ''' </summary>
    Public Function ObtenerAgregacionPassPool(ByVal Cliente As Long) As String
        On Error GoTo ErrorHandler
        Dim _retVal As String = ""

        Dim sCadena As String
        Dim sAnyo As String
        Dim sComercializadora As String
        Dim sDto As String
        Dim sCliente As String
        Dim sMedida As String
        Dim sAltaBaja As String
        Dim sDistReparto As String
        Dim sTarifa As String
        Dim sDiscriminador As String
        Dim nTension As Integer
        Dim sMaximetro As String
        Dim sTarifaImpropia As String = ""

        ' Reads the subscriber's distributor, voltage step, power and tariff text; only the tariff
        ' text is used below.
        Dim cmdDatosCab As New SqlClient.SqlCommand("Select a.emppeaje as Distribuidora, s.Escalon as Tension, a.pckw_ab as Potencia, t.texto as Tarifa from Abonados a left join tarifaspeajes t on a.empresa=t.empresa and a.tarifapeaje=t.codigo left join tensionsuministro s on a.empresa=s.empresa and a.tension=s.codigo where a.empresa=@empresa and a.codabonado=@cliente", db)
        cmdDatosCab.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
        cmdDatosCab.Parameters.Add("@cliente", SqlDbType.Int).Value = Cliente
        Dim dtDatosCab As New DataTable
        Dim adpDatosCab As New SqlClient.SqlDataAdapter(cmdDatosCab)
        adpDatosCab.Fill(dtDatosCab)
        ' An unknown subscriber yields "", which makes PerfilarFactura return Nothing.
        If dtDatosCab.Rows.Count = 0 Then
            ObtenerAgregacionPassPool = ""
            Exit Function
        End If

        sDto = "0"
        sAnyo = "0000"

        Dim tComer As New DataTable
        ' The retailer part is the lowest code marked as own (PROPIA = 'S'), padded to four
        ' digits, or "0000" if none. PerfilarFactura reads fixed positions, which assume this part
        ' stays four characters.
        Dim cmdComer As New SqlClient.SqlCommand("SELECT CODIGO FROM COMERCIALIZADORAS WHERE EMPRESA=@EMPRESA AND PROPIA='S' ORDER BY CODIGO ASC", db)
        cmdComer.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        Dim adpComer As New SqlClient.SqlDataAdapter(cmdComer)
        adpComer.Fill(tComer)
        If tComer.Rows.Count <> 0 Then
            sComercializadora = Format(tComer.Rows(0).Item("CODIGO"), "0000")
        Else
            sComercializadora = "0000"
        End If

        tComer = Nothing
        adpComer = Nothing
        cmdComer = Nothing

        sAltaBaja = "E0"

        nTension = 2        'Siempre el 2
        sMedida = "2A"      'Medida Activa
        sMaximetro = "E1"   'Medida de Potencia
        sDistReparto = "05"

        ' A null tariff leaves the text empty, so none of the cases match and the defaults "2A"
        ' and "E1" stand.
        If Not dtDatosCab.Rows(0).Item("Tarifa") Is DBNull.Value Then
            sTarifaImpropia = dtDatosCab.Rows(0).Item("Tarifa")
        End If

        ' Drops dots, spaces and every "N", then trims. "2.0 DHA" becomes "20DHA", which maps to
        ' measurement "2A" and meter type "E2".
        sTarifaImpropia = Replace(sTarifaImpropia, ".", "")
        sTarifaImpropia = Replace(sTarifaImpropia, " ", "")
        sTarifaImpropia = Replace(sTarifaImpropia, "N", "")
        sTarifaImpropia = Trim(sTarifaImpropia)

        ' Tariff text that matches no case keeps measurement "2A" and meter type "E1".
        Select Case UCase(sTarifaImpropia)
            Case "20A"
                sMedida = "2A"
                sMaximetro = "E1"
            Case "20DHA", "20ADH"
                sMedida = "2A"
                sMaximetro = "E2"
            Case "21A"
                sMedida = "21"
                sMaximetro = "E1"
            Case "21DHA", "21ADH"
                sMedida = "21"
                sMaximetro = "E2"
            Case "20DHS", "20HDS"
                sMedida = "2A"
                sMaximetro = "E3"
            Case "21DHS", "21HDS"
                sMedida = "21"
                sMaximetro = "E3"
            Case "30A", "N30A"
                sMedida = "30"
                sMaximetro = "E3"
            Case "31A", "31", "N31A"
                sMedida = "31"
                sMaximetro = "E3"
            ' For example "6.1A" normalises to "61A", and removing "A" gives measurement "61" with
            ' meter type "G0".
            Case "61", "62", "63", "61A", "62A", "63A"
                sMedida = UCase(sTarifaImpropia).Replace("A", "").Replace(".", "").Replace(" ", "") 'No sirve para Horaria
                sMaximetro = "G0"
        End Select

        ' 4 + 4 + 1 + 2 + 2 + 2 + 2 characters, putting measurement at 12 and meter type at 14,
        ' where the profiling functions read them.
        sCadena = sAnyo & sComercializadora & sDto & sAltaBaja & sMedida & sMaximetro & sDistReparto

        ObtenerAgregacionPassPool = sCadena
        _retVal = sCadena
        ObtenerAgregacionPassPool = _retVal
        Exit Function
ErrorHandler:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Function

    ''' <summary>
    ''' Same code as the subscriber overload, but it takes the tariff text directly and needs no
    ''' subscriber lookup, so it never returns "".
    ''' </summary>
    Public Function ObtenerAgregacionPassPool(ByVal Tarifa As String) As String
        On Error GoTo ErrorHandler
        Dim _retVal As String = ""

        Dim sCadena As String
        Dim sAnyo As String
        Dim sComercializadora As String
        Dim sDto As String
        Dim sMedida As String
        Dim sAltaBaja As String
        Dim sDistReparto As String
        Dim sTarifa As String
        Dim sDiscriminador As String
        Dim nTension As Integer
        Dim sMaximetro As String
        Dim sTarifaImpropia As String = ""

        sDto = "0"
        sAnyo = "0000"

        Dim tComer As New DataTable
        Dim cmdComer As New SqlClient.SqlCommand("SELECT CODIGO FROM COMERCIALIZADORAS WHERE EMPRESA=@EMPRESA AND PROPIA='S' ORDER BY CODIGO ASC", db)
        cmdComer.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        Dim adpComer As New SqlClient.SqlDataAdapter(cmdComer)
        adpComer.Fill(tComer)
        If tComer.Rows.Count <> 0 Then
            sComercializadora = Format(tComer.Rows(0).Item("CODIGO"), "0000")
        Else
            sComercializadora = "0000"
        End If

        tComer = Nothing
        adpComer = Nothing
        cmdComer = Nothing

        sAltaBaja = "E0"

        nTension = 2        'Siempre el 2
        sMedida = "2A"      'Medida Activa
        sMaximetro = "E1"   'Medida de Potencia
        sDistReparto = "05"

        ' The given tariff text goes through the same normalisation and mapping as the subscriber
        ' overload.
        sTarifaImpropia = Tarifa

        sTarifaImpropia = Replace(sTarifaImpropia, ".", "")
        sTarifaImpropia = Replace(sTarifaImpropia, " ", "")
        sTarifaImpropia = Replace(sTarifaImpropia, "N", "")
        sTarifaImpropia = Trim(sTarifaImpropia)

        Select Case UCase(sTarifaImpropia)
            Case "20A"
                sMedida = "2A"
                sMaximetro = "E1"
            Case "20DHA", "20ADH"
                sMedida = "2A"
                sMaximetro = "E2"
            Case "21A"
                sMedida = "21"
                sMaximetro = "E1"
            Case "21DHA", "21ADH"
                sMedida = "21"
                sMaximetro = "E2"
            Case "20DHS", "20HDS"
                sMedida = "2A"
                sMaximetro = "E3"
            Case "21DHS", "21HDS"
                sMedida = "21"
                sMaximetro = "E3"
            Case "30A", "N30A"
                sMedida = "30"
                sMaximetro = "E3"
            Case "31A", "31", "N31A"
                sMedida = "31"
                sMaximetro = "E3"
            Case "61", "62", "63", "61A", "62A", "63A"
                sMedida = UCase(sTarifaImpropia).Replace("A", "").Replace(".", "").Replace(" ", "") 'No sirve para Horaria
                sMaximetro = "G0"
        End Select

        sCadena = sAnyo & sComercializadora & sDto & sAltaBaja & sMedida & sMaximetro & sDistReparto

        ObtenerAgregacionPassPool = sCadena
        _retVal = sCadena
        ObtenerAgregacionPassPool = _retVal
        Exit Function
ErrorHandler:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Function

    ''' <summary>
    ''' Same code built from tariff text, with the retailer taken from the COMERCIALIZADORA table on
    ''' dbNew for the universal environment.
    ''' </summary>
    Public Function ObtenerAgregacionPassPoolNuevo(ByVal Tarifa As String) As String
        On Error GoTo ErrorHandler
        Dim _retVal As String = ""

        Dim sCadena As String
        Dim sAnyo As String
        Dim sComercializadora As String
        Dim sDto As String
        Dim sMedida As String
        Dim sAltaBaja As String
        Dim sDistReparto As String
        Dim sTarifa As String
        Dim sDiscriminador As String
        Dim nTension As Integer
        Dim sMaximetro As String
        Dim sTarifaImpropia As String = ""

        sDto = "0"
        sAnyo = "0000"

        Dim tComer As New DataTable
        ' The lowest CODIGOREE among retailers that have an IdEmpresa, padded to four digits, or
        ' "0000" if none.
        Dim cmdComer As New SqlClient.SqlCommand("SELECT CODIGOREE FROM COMERCIALIZADORA WHERE Entorno = @Entorno AND IdEmpresa is not null ORDER BY CODIGOREE ASC", dbNew)
        cmdComer.Parameters.Add("@Entorno", SqlDbType.NVarChar).Value = universal
        Dim adpComer As New SqlClient.SqlDataAdapter(cmdComer)
        adpComer.Fill(tComer)
        If tComer.Rows.Count <> 0 Then
            sComercializadora = Format(tComer.Rows(0).Item("CODIGOREE"), "0000")
        Else
            sComercializadora = "0000"
        End If

        tComer = Nothing
        adpComer = Nothing
        cmdComer = Nothing

        sAltaBaja = "E0"

        nTension = 2        'Siempre el 2
        sMedida = "2A"      'Medida Activa
        sMaximetro = "E1"   'Medida de Potencia
        sDistReparto = "05"

        sTarifaImpropia = Tarifa

        sTarifaImpropia = Replace(sTarifaImpropia, ".", "")
        sTarifaImpropia = Replace(sTarifaImpropia, " ", "")
        sTarifaImpropia = Replace(sTarifaImpropia, "N", "")
        sTarifaImpropia = Trim(sTarifaImpropia)

        Select Case UCase(sTarifaImpropia)
            Case "20A"
                sMedida = "2A"
                sMaximetro = "E1"
            Case "20DHA", "20ADH"
                sMedida = "2A"
                sMaximetro = "E2"
            Case "21A"
                sMedida = "21"
                sMaximetro = "E1"
            Case "21DHA", "21ADH"
                sMedida = "21"
                sMaximetro = "E2"
            Case "20DHS", "20HDS"
                sMedida = "2A"
                sMaximetro = "E3"
            Case "21DHS", "21HDS"
                sMedida = "21"
                sMaximetro = "E3"
            Case "30A", "N30A"
                sMedida = "30"
                sMaximetro = "E3"
            Case "31A", "31", "N31A"
                sMedida = "31"
                sMaximetro = "E3"
            Case "61", "62", "63", "61A", "62A", "63A"
                sMedida = UCase(sTarifaImpropia).Replace("A", "").Replace(".", "").Replace(" ", "") 'No sirve para Horaria
                sMaximetro = "G0"
        End Select

        sCadena = sAnyo & sComercializadora & sDto & sAltaBaja & sMedida & sMaximetro & sDistReparto

        ObtenerAgregacionPassPoolNuevo = sCadena
        _retVal = sCadena
        ObtenerAgregacionPassPoolNuevo = _retVal
        Exit Function
ErrorHandler:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Function

    ''' <summary>
    ''' Builds the aggregation code for a contract on dbNew, matched by environment and contract
    ''' code, with the retailer taken as in the string overload. Returns "" when the contract is not
    ''' found.
    ''' </summary>
    Public Function ObtenerAgregacionPassPoolNuevo(ByVal Cliente As Long) As String
        On Error GoTo ErrorHandler
        Dim _retVal As String = ""

        Dim sCadena As String
        Dim sAnyo As String
        Dim sComercializadora As String
        Dim sDto As String
        Dim sCliente As String
        Dim sMedida As String
        Dim sAltaBaja As String
        Dim sDistReparto As String
        Dim sTarifa As String
        Dim sDiscriminador As String
        Dim nTension As Integer
        Dim sMaximetro As String
        Dim sTarifaImpropia As String = ""
        Dim nPotencia1 As Double

        ' Groups by tariff, voltage and distributor and takes the highest contracted power. Only
        ' the first row's tariff text decides the code.
        Dim cmdDatosCab As New SqlClient.SqlCommand("SELECT distinct Distribuidora.CodigoREE AS DISTRIBUIDORA, textotension as Tension, max(cp.PotenciaContratada) as pckw_ab, T.TextoTarifaPeaje AS TARIFA FROM Contrato " & _
            "left join dbo.tensionsuministro on tensionsuministro.idtensionsuministro = contrato.idtensionSuministro " & _
            " LEFT JOIN dbo.CUPS    " & _
            " ON contrato.IdCups = dbo.CUPS.IdCups " & _
            " LEFT JOIN dbo.Distribuidora    " & _
            " ON dbo.CUPS.IdDistribuidora = dbo.Distribuidora.IdDistribuidora " & _
            " LEFT JOIN dbo.TarifaPeaje T" & _
            " ON t.IdTarifaPeaje = Contrato.IdTarifaPeaje " & _
            " LEFT JOIN CONTRATOPOTENCIA cp ON Contrato.IdContrato = cp.IdContrato " & _
            " WHERE Contrato.Entorno = @entorno AND Contrato.CodigoContrato = @cliente group by T.IdTarifaPeaje, T.TextoTarifaPeaje,textotension, Distribuidora.CodigoREE", dbNew)
        cmdDatosCab.Parameters.Add("@entorno", SqlDbType.NVarChar).Value = Entorno
        cmdDatosCab.Parameters.Add("@cliente", SqlDbType.Int).Value = Cliente
        Dim dtDatosCab As New DataTable
        Dim adpDatosCab As New SqlClient.SqlDataAdapter(cmdDatosCab)
        adpDatosCab.Fill(dtDatosCab)
        ' No contract row gives an empty code, which PerfilarFacturaNuevo treats as nothing to
        ' profile.
        If dtDatosCab.Rows.Count = 0 Then
            ObtenerAgregacionPassPoolNuevo = ""
            Exit Function
        End If

        sDto = "0"

        sAnyo = "0000"

        Dim tComer As New DataTable
        Dim cmdComer As New SqlClient.SqlCommand("SELECT CODIGOREE FROM COMERCIALIZADORA WHERE Entorno = @Entorno AND IdEmpresa is not null ORDER BY CODIGOREE ASC", dbNew)
        cmdComer.Parameters.Add("@Entorno", SqlDbType.NVarChar).Value = universal
        Dim adpComer As New SqlClient.SqlDataAdapter(cmdComer)
        adpComer.Fill(tComer)
        If tComer.Rows.Count <> 0 Then
            sComercializadora = Format(tComer.Rows(0).Item("CODIGOREE"), "0000")
        Else
            sComercializadora = "0000"
        End If

        tComer = Nothing
        adpComer = Nothing
        cmdComer = Nothing

        nTension = 2        'Siempre el 2
        sAltaBaja = "E0"
        If Not dtDatosCab.Rows(0).Item("pckw_ab") Is DBNull.Value Then
            nPotencia1 = Format(Math.Abs(dtDatosCab.Rows(0).Item("pckw_ab")), "###,###.000")
        End If
        sMedida = "2A"      'Medida Activa
        sMaximetro = "E1"   'Medida de Potencia
        sDistReparto = "05"

        If Not dtDatosCab.Rows(0).Item("Tarifa") Is DBNull.Value Then
            sTarifaImpropia = dtDatosCab.Rows(0).Item("Tarifa")
        End If

        sTarifaImpropia = Replace(sTarifaImpropia, ".", "")
        sTarifaImpropia = Replace(sTarifaImpropia, " ", "")
        sTarifaImpropia = Replace(sTarifaImpropia, "N", "")
        sTarifaImpropia = Trim(sTarifaImpropia)

        Select Case UCase(sTarifaImpropia)
            Case "20A"
                sMedida = "2A"
                sMaximetro = "E1"
            Case "20DHA", "20ADH"
                sMedida = "2A"
                sMaximetro = "E2"
            Case "21A"
                sMedida = "21"
                sMaximetro = "E1"
            Case "21DHA", "21ADH"
                sMedida = "21"
                sMaximetro = "E2"
            Case "20DHS", "20HDS"
                sMedida = "2A"
                sMaximetro = "E3"
            Case "21DHS", "21HDS"
                sMedida = "21"
                sMaximetro = "E3"
            Case "30A", "N30A"
                sMedida = "30"
                sMaximetro = "E3"
            Case "31A", "31", "N31A"
                sMedida = "31"
                sMaximetro = "E3"
            Case "61", "62", "63", "61A", "62A", "63A"
                sMedida = UCase(sTarifaImpropia).Replace("A", "").Replace(".", "").Replace(" ", "") 'No sirve para Horaria
                sMaximetro = "G0"
        End Select

        sCadena = sAnyo & sComercializadora & sDto & sAltaBaja & sMedida & sMaximetro & sDistReparto

        ObtenerAgregacionPassPoolNuevo = sCadena
        _retVal = sCadena
        ObtenerAgregacionPassPoolNuevo = _retVal

        Exit Function
ErrorHandler:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Function

    ''' <summary>
    ''' Same last-Sunday search as Dia_Que_Adelanta_Hora. PerfilarFactura and PerfilarFacturaNuevo
    ''' call it with October.
    ''' </summary>
    Public Function Dia_Que_Baja_Hora(ByVal w_Año As Integer, ByVal w_Mes As Integer) As Integer
        Dim DiasMes As Integer
        Dim Dia As Integer
        Dim k As Date
        DiasMes = Dias_Mes(w_Año, w_Mes)
        For Dia = DiasMes To 1 Step -1
            k = CDate(Format(Dia, "00") & "/" & Format(w_Mes, "00") & "/" & Format(w_Año, "0000"))
            If Weekday(k, vbSunday) = 1 Then
                Dia_Que_Baja_Hora = Dia
                Exit Function
            End If
        Next

        Dia_Que_Baja_Hora = -1

    End Function

    ''' <summary>
    ''' Returns, as text, the period CalendarioHoras assigns to one hour of one day for the given
    ''' calendar and tariff. The caller converts it to Integer.
    ''' </summary>
    Public Function HoraPeriodo(ByVal Dia As Integer, ByVal Hora As Integer, ByVal Tarifa As Integer, ByVal AñoPerf As Integer, ByVal MesPerf As Integer, ByVal CalendarioActual As Integer) As String
        On Error GoTo ErrorHandler
        Dim dtPerfil As New DataTable
        ' Period 2 is returned when no calendar row exists, when the hour column is null, or when
        ' an error occurs before a value is read.
        HoraPeriodo = "2"
        Dim cmdPerfil As New SqlCommand("Select * from CalendarioHoras where empresa=@empresa and Calendario=" & CalendarioActual & " and Tarifa=" & Tarifa & " and Año=" & AñoPerf & " and Mes=" & MesPerf & " and dia=" & Dia & "", db)
        cmdPerfil.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
        Dim adpPerfil As New SqlDataAdapter(cmdPerfil)
        adpPerfil.Fill(dtPerfil)
        If dtPerfil.Rows.Count > 0 Then
            Dim Cont As Integer
            Cont = 0
            ' Only the first matching row is read; its Hora column for this hour holds the period.
            If Not dtPerfil.Rows(Cont).Item("Hora" & Hora & "") Is DBNull.Value Then
                HoraPeriodo = dtPerfil.Rows(Cont).Item("Hora" & Hora & "")
            End If
        End If

        dtPerfil = Nothing
        Exit Function
ErrorHandler:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Function


End Module
