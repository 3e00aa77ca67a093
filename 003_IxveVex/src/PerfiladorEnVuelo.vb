' Spreads a meter reading's energy totals for up to six tariff periods over the hours of each day
' it covers, and stores one row of hourly values per day. Lectura2021 loads the reading and its
' tariff data and builds a fixed-layout aggregation code. PerfilarLectura2021 trims the date range
' by distributor criteria and passes the totals to PerfilarLecturaGuardando. That function picks a
' coefficient column and a profile table, gets each period's coefficient sum for the whole range
' from ObtenerCoeficientesAcumulados, then walks the profile rows day by day, computes each hour's
' share and hands each finished day to GuardarPerfilado. Every query runs on the shared Datos.db
' connection filtered by Datos.CodigoEmpresa, and the routines with On Error handlers show the
' error and resume at the next statement.
Imports System.Data.SqlClient

Module PerfiladorEnVuelo
    ''' <summary>
    ''' Returns an empty string when the days have been profiled and saved, or when the aggregation
    ''' code is blank; otherwise it returns a message for the caller to show. Each hour's value is
    ''' the period total times that hour's coefficient, divided by that period's coefficient sum
    ''' over the whole range.
    ''' </summary>
    Private Function PerfilarLecturaGuardando(ByVal Cliente As Long,
                    ByVal w_Agregacion As String,
                    ByVal w_Activa1 As Long, ByVal w_Activa2 As Long, ByVal w_Activa3 As Long,
                    ByVal w_Activa4 As Long, ByVal w_Activa5 As Long, ByVal w_Activa6 As Long,
                    ByVal w_Reactiva1 As Long, ByVal w_Reactiva2 As Long, ByVal w_Reactiva3 As Long,
                    ByVal w_Reactiva4 As Long, ByVal w_Reactiva5 As Long, ByVal w_Reactiva6 As Long,
                    ByVal Tarifa As Integer,
                    ByVal desdeFecha As Date, ByVal hastaFecha As Date,
                    ByVal NombreTarifa As String,
                    ByVal NumeroFactura As String,
                    ByVal calendario As Integer,
                    Peaje As Boolean, UP As String) As String

        Dim i As Integer, w_Fecha_Ini As String, w_Fecha_Fin As String
        Dim w_Dia As Integer, w_Mes As Integer, w_Año As Integer, w_Hora As Integer
        Dim w_Fecha As Date
        Dim w_Hora_Periodo As Integer
        Dim w_Coeficiente_A As Double
        Dim w_Activa As Long, w_Reactiva As Long
        Dim w_Registro_A As Double, w_Registro_R As Double
        Dim w_Decimal_Registro_A As Double, w_Decimal_Registro_R As Double
        Dim w_Registro_A_Transformado As Double, w_Registro_R_Transformado As Double
        Dim W_Tipo_Coeficiente As String = ""

        ' Index 0 is unused and slots 1 to 25 hold one day's hours, so a day with one extra hour
        ' still fits. The same arrays are reused for every day and cleared at the top of the outer
        ' loop.
        Dim w_registro_A_Perfilado(25) As Double
        Dim w_registro_R_Perfilado(25) As Double

        ' From here any runtime error shows its description, and Resume Next continues with the
        ' following statement, so a failed query or conversion does not stop the function and can
        ' leave variables at their earlier or default values.
        On Error GoTo Err_Perfilar_Lectura

        Dim w_Activa1_aux As Long
        Dim w_Activa2_aux As Long
        Dim w_Activa3_aux As Long
        Dim w_Activa4_aux As Long
        Dim w_Activa5_aux As Long
        Dim w_Activa6_aux As Long

        ' A blank code returns the same empty string as success, so PerfilarLectura2021 shows
        ' nothing and no rows are written.
        If Trim(w_Agregacion) = "" Then
            PerfilarLecturaGuardando = ""
            Exit Function
        End If
        ' In codes built by ObtenerAgregacionPassPool2021, characters 12-13 are the PActiva part
        ' and 14-15 the Tension_Tarifa part; CodTarifa is used only in the missing-coefficients
        ' message below.
        Dim CodTarifa As String = Mid(w_Agregacion, 12, 2)

        Dim CodigoPeaje As String = Mid(w_Agregacion, 14, 2)

        w_Activa1_aux = w_Activa1
        w_Activa2_aux = w_Activa2
        w_Activa3_aux = w_Activa3
        w_Activa4_aux = w_Activa4
        w_Activa5_aux = w_Activa5
        w_Activa6_aux = w_Activa6

        w_Activa1 = w_Activa1_aux
        w_Activa2 = w_Activa2_aux
        w_Activa3 = w_Activa3_aux
        w_Activa4 = w_Activa4_aux
        w_Activa5 = w_Activa5_aux
        w_Activa6 = w_Activa6_aux

        Dim w_Reactiva1_aux As Long
        Dim w_Reactiva2_aux As Long
        Dim w_Reactiva3_aux As Long
        Dim w_Reactiva4_aux As Long
        Dim w_Reactiva5_aux As Long
        Dim w_Reactiva6_aux As Long

        w_Reactiva1_aux = w_Reactiva1
        w_Reactiva2_aux = w_Reactiva2
        w_Reactiva3_aux = w_Reactiva3
        w_Reactiva1_aux = w_Reactiva4
        w_Reactiva2_aux = w_Reactiva5
        w_Reactiva3_aux = w_Reactiva6

        w_Reactiva1 = w_Reactiva1_aux
        w_Reactiva2 = w_Reactiva2_aux
        w_Reactiva3 = w_Reactiva3_aux
        w_Reactiva4 = w_Reactiva4_aux
        w_Reactiva5 = w_Reactiva5_aux
        w_Reactiva6 = w_Reactiva6_aux

        Dim coeficiente As Double

        ' CoeficienteREE holds a column name, not a value: it is used below and in
        ' ObtenerCoeficientesAcumulados to read the hourly coefficient from the chosen profile
        ' table. Only the first matching row is used.
        Dim Coeficientes2021 As New DataTable
        Dim Sqlcadena3 As New SqlClient.SqlCommand("Select CoeficienteREE from tarifasaccesocne " &
                                                   " where empresa=@EMPRESA and Codigo=@CODIGO",
                                                   Datos.db)
        Sqlcadena3.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
        Sqlcadena3.Parameters.Add("@CODIGO", SqlDbType.Int).Value = Tarifa

        Dim AdaptadorCoeficientes As New SqlClient.SqlDataAdapter(Sqlcadena3)
        AdaptadorCoeficientes.Fill(Coeficientes2021)

        If Coeficientes2021.Rows.Count = 0 Then
            PerfilarLecturaGuardando = "No existen coeficientes de reparto para la tarifa " & CodTarifa
            Exit Function
        End If

        W_Tipo_Coeficiente = Coeficientes2021.Rows(0).Item("CoeficienteREE").ToString

        Dim TablaCoeficientes As String

        Dim CoeficientesAcumulados As Object
        w_Fecha_Ini = desdeFecha
        w_Fecha_Fin = hastaFecha

        TablaCoeficientes = ""
        ' Table choice: an end date in the current month reads PerfilesREEIniciales. An end date
        ' in the previous month also reads it while today is before day 7; the December test is
        ' needed because Now.Month - 1 is 0 in January. Any other end date reads PerfilesREE. For
        ' example, on day 5 an end date in last month uses PerfilesREEIniciales, but on day 8 it
        ' uses PerfilesREE.
        If hastaFecha.Month <> Now.Month OrElse hastaFecha.Year <> Now.Year Then
            If ((hastaFecha.Month = Now.Month - 1 AndAlso hastaFecha.Year = Now.Year) OrElse (Now.Month = 1 AndAlso hastaFecha.Month = 12 AndAlso hastaFecha.Year = Now.Year - 1)) AndAlso Now.Day < 7 Then
                TablaCoeficientes = "PerfilesREEIniciales"
            Else
                TablaCoeficientes = "PerfilesREE"
            End If
        Else
            TablaCoeficientes = "PerfilesREEIniciales"
        End If
        ' The end date goes first because that is the parameter order of
        ' ObtenerCoeficientesAcumulados. Both dates pass through the String variables and CDate,
        ' so they are formatted and reparsed with the current culture.
        CoeficientesAcumulados = ObtenerCoeficientesAcumulados(W_Tipo_Coeficiente, CDate(w_Fecha_Fin), CDate(w_Fecha_Ini), Tarifa, calendario, TablaCoeficientes, NombreTarifa)
        If CoeficientesAcumulados Is Nothing Then
            PerfilarLecturaGuardando = "No existen coeficientes entre las fechas " & w_Fecha_Ini & " y " & w_Fecha_Fin
            Exit Function
        End If

        Dim Coeficientes As New DataTable
        ' The table name comes from one of the two literals chosen above. DIA, MES and AÑO are
        ' joined into a day/month/year string and converted with style 103, so the range test
        ' works on whole days, both ends included. Ordering by year, month, day, hour and epoca
        ' keeps each day's rows together, which the day loop below depends on.
        Dim SqlCadena_Coeficientes As New SqlClient.SqlCommand("Select * from " & TablaCoeficientes & " where empresa=@EMPRESA" &
                                                               " and CONVERT(DATETIME," &
                                    "CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103))" &
                                        " >= @DESDE" &
                                        " and CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103))" &
                                        " <= @HASTA" &
                                        " order by año,mes,dia,hora,epoca", Datos.db)
        SqlCadena_Coeficientes.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
        SqlCadena_Coeficientes.Parameters.Add("@DESDE", SqlDbType.DateTime).Value = desdeFecha
        SqlCadena_Coeficientes.Parameters.Add("@HASTA", SqlDbType.DateTime).Value = hastaFecha
        Dim adapcoef As New SqlDataAdapter(SqlCadena_Coeficientes)
        adapcoef.Fill(Coeficientes)
        If Coeficientes.Rows.Count = 0 Then
            PerfilarLecturaGuardando = "No existen coeficientes entre las fechas " & w_Fecha_Ini & " y " & w_Fecha_Fin
            Exit Function
        End If


        Dim mifila As Integer = 0

        ' Outer loop, one pass per day. Only the inner loop advances mifila, and it stops at the
        ' first row of the next day, so the next pass starts there.
        Do While mifila <= Coeficientes.Rows.Count - 1
            For i = 1 To 25
                w_registro_A_Perfilado(i) = 0
                w_registro_R_Perfilado(i) = 0
            Next
            w_Dia = Coeficientes.Rows(mifila).Item("dia")
            w_Mes = Coeficientes.Rows(mifila).Item("Mes")
            w_Año = Coeficientes.Rows(mifila).Item("Año")
            ' w_Fecha is built from a day/month/year string, converted under the current culture,
            ' and used only to detect the autumn clock-change day; w_Dia, w_Mes and w_Año are the
            ' values saved.
            w_Fecha = Coeficientes.Rows(mifila).Item("dia") & "/" & Coeficientes.Rows(mifila).Item("Mes") & "/" & Coeficientes.Rows(mifila).Item("Año")
            Dim EsCambioHora As Boolean = False
            ' Any Sunday from day 25 to 31 of October is the month's last Sunday, the day the
            ' clock goes back and the day has an extra hour.
            If w_Fecha.Month = 10 AndAlso w_Fecha.Day > 24 AndAlso w_Fecha.DayOfWeek = DayOfWeek.Sunday Then
                EsCambioHora = True
            End If
            Do While mifila <= Coeficientes.Rows.Count - 1
                ' Only the day number is compared; because of the ordering, a change of day number
                ' marks the end of the current day's rows.
                If Coeficientes.Rows(mifila).Item("Dia") = w_Dia Then ' Todos los dias de ese mismo dia
                    Dim w_Epoca As String = Coeficientes.Rows(mifila).Item("Epoca")

                    ' For PerfilesREE rows on the clock-change day the hour becomes Hora + 1 -
                    ' Epoca: Hora 3 with Epoca 0 gives 4, and with Epoca 1 it stays 3. Other rows
                    ' keep Hora. IIf evaluates both branches, so CDbl(w_Epoca) runs on every row.
                    ' ObtenerCoeficientesAcumulados applies the same shift, and both must stay in
                    ' step.
                    w_Hora = Coeficientes.Rows(mifila).Item("Hora") + IIf(EsCambioHora And TablaCoeficientes = "PerfilesREE", 1 - (CDbl(w_Epoca)), 0) ' Hora real, para encontrar el periodo
                    ' The period number returned here selects which period total and which
                    ' accumulated sum apply to this hour. A result outside 1 to 6 matches no Case,
                    ' so the previous row's values are reused; on the first row coeficiente is
                    ' still 0, which ends the run.
                    w_Hora_Periodo = PerfiladoTarificador.HoraPeriodo(w_Dia, w_Hora, Tarifa, Coeficientes.Rows(mifila).Item("Año"), Coeficientes.Rows(mifila).Item("Mes"), calendario)
                    w_Coeficiente_A = Coeficientes.Rows(mifila).Item(If(W_Tipo_Coeficiente, ""))
                    Select Case w_Hora_Periodo
                        Case 1
                            w_Activa = w_Activa1
                            w_Reactiva = w_Reactiva1
                            coeficiente = CoeficientesAcumulados(1)
                        Case 2
                            w_Activa = w_Activa2
                            w_Reactiva = w_Reactiva2
                            coeficiente = CoeficientesAcumulados(2)
                        Case 3
                            w_Activa = w_Activa3
                            w_Reactiva = w_Reactiva3
                            coeficiente = CoeficientesAcumulados(3)
                        Case 4
                            w_Activa = w_Activa4
                            w_Reactiva = w_Reactiva4
                            coeficiente = CoeficientesAcumulados(4)
                        Case 5
                            w_Activa = w_Activa5
                            w_Reactiva = w_Reactiva5
                            coeficiente = CoeficientesAcumulados(5)
                        Case 6
                            w_Activa = w_Activa6
                            w_Reactiva = w_Reactiva6
                            coeficiente = CoeficientesAcumulados(6)
                    End Select
                    ' A zero sum ends the day loop and, through the check after it, the whole run.
                    ' The day in progress is not saved, earlier days stay saved, and the function
                    ' still returns an empty string. This check also prevents division by zero.
                    If coeficiente = 0 Then Exit Do
                    ' Example: period total 300, hour coefficient 0.2 and period sum 0.6 give 100.
                    ' The difference between each value and its RoundSys result is added to the
                    ' next hour's value. That carry is never reset, so it flows across periods and
                    ' days alike instead of being lost.
                    w_Registro_A = Math.Round(w_Activa * w_Coeficiente_A / coeficiente, 12) + w_Decimal_Registro_A
                    Dim aux As Double = w_Registro_A
                    w_Registro_A_Transformado = Datos.RoundSys(aux, 12)
                    w_Decimal_Registro_A = w_Registro_A - w_Registro_A_Transformado
                    ' Reactive energy follows the same rule without the prior Math.Round;
                    ' PerfilarLectura2021 passes zero for all six reactive totals.
                    w_Registro_R = w_Reactiva * w_Coeficiente_A / coeficiente + w_Decimal_Registro_R
                    aux = w_Registro_R
                    w_Registro_R_Transformado = Datos.RoundSys(aux, 12)
                    w_Decimal_Registro_R = w_Registro_R - w_Registro_R_Transformado
                    ' Every branch stores the value in the slot numbered w_Hora, so the month and
                    ' clock-change tests do not change where it lands. An hour outside 0 to 25
                    ' raises an error that the handler reports, and the store is skipped.
                    If w_Mes = 10 Then
                        If PerfiladoTarificador.Dia_Que_Baja_Hora(w_Año, w_Mes) = w_Dia Then
                            w_registro_A_Perfilado(w_Hora) = w_Registro_A_Transformado
                            w_registro_R_Perfilado(w_Hora) = w_Registro_R_Transformado
                        Else
                            w_registro_A_Perfilado(w_Hora) = w_Registro_A_Transformado
                            w_registro_R_Perfilado(w_Hora) = w_Registro_R_Transformado
                        End If
                    Else
                        If w_Mes = 3 Then
                            w_registro_A_Perfilado(w_Hora) = w_Registro_A_Transformado
                            w_registro_R_Perfilado(w_Hora) = w_Registro_R_Transformado
                        Else
                            w_registro_A_Perfilado(w_Hora) = w_Registro_A_Transformado
                            w_registro_R_Perfilado(w_Hora) = w_Registro_R_Transformado
                        End If
                    End If
                Else
                    Exit Do
                End If
                mifila = mifila + 1
            Loop
            If coeficiente = 0 Then Exit Do
            ' Saves the finished day; hours without a profile row keep the zero set at the top of
            ' the loop. DoEvents lets the window repaint during long ranges.
            GuardarPerfilado(Cliente, w_Agregacion, NumeroFactura, Tarifa, NombreTarifa, w_registro_A_Perfilado, w_registro_R_Perfilado,
                             CDate(w_Fecha_Ini), CDate(w_Fecha_Fin), w_Año, w_Mes, w_Dia, Peaje, UP)
            Application.DoEvents()
        Loop

        Coeficientes = Nothing
        PerfilarLecturaGuardando = ""
        Exit Function

Err_Perfilar_Lectura:

        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Function
    ''' <summary>
    ''' Returns a seven-element Object array, index 0 unused, where element n is the sum of the
    ''' coefficient column over every hour that CalendarioHoras assigns to period n, across all
    ''' calendar days in the range. It returns Nothing when a calendar day has no profile rows. It
    ''' returns all zeros when the calendar has no days in the range, which makes the caller stop at
    ''' its zero check.
    ''' </summary>
    Private Function ObtenerCoeficientesAcumulados(ByVal w_Tipo_Coeficiente As String, ByVal FechaFinalPerfilado As Date, ByVal FechaInicioPerfilado As Date, ByVal Tarifa As Integer, ByVal CalendarioActual As Integer, ByVal TablaPerfiles As String, ByVal NombreTarifa As String)

        On Error GoTo Err_Perfilar_Coeficientes

        Dim VectorAcumuladoCoeficientes(6)
        Dim i As Integer
        Dim Fechas As New DataTable
        Dim Periodos As New DataTable

        For i = 1 To 6
            VectorAcumuladoCoeficientes(i) = 0
        Next
        Dim nombretabla As String = NombreTarifa.Replace(".", "").Replace(" ", "").Replace("N", "")
        ' CalendarioHoras has one row per day for a calendar and tariff, with columns Hora1, Hora2
        ' and onward giving each hour's period. The date test uses the same day/month/year
        ' conversion as the caller's profile query.
        Dim SQLFechas As New SqlClient.SqlCommand("select * from CalendarioHoras where empresa=@EMPRESA and Calendario=@CALENDARIO" &
                                                  " and CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103))" &
                                                  " >= @DESDE" &
                                                  " and CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103))" &
                                                  " <= @HASTA" &
                                                  " and Tarifa=@TARIFA" &
                                                  " order by año, mes, dia", Datos.db)
        SQLFechas.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
        SQLFechas.Parameters.Add("@CALENDARIO", SqlDbType.Int).Value = CalendarioActual
        SQLFechas.Parameters.Add("@DESDE", SqlDbType.DateTime).Value = FechaInicioPerfilado
        SQLFechas.Parameters.Add("@HASTA", SqlDbType.DateTime).Value = FechaFinalPerfilado
        SQLFechas.Parameters.Add("@TARIFA", SqlDbType.Int).Value = Tarifa

        Dim adaprices As New SqlDataAdapter(SQLFechas)
        adaprices.Fill(Fechas)
        If Fechas.Rows.Count <> 0 Then
            Dim indiceFechas As Integer
            For indiceFechas = 0 To Fechas.Rows.Count - 1
                ' Profile rows for one calendar day, from the same table the caller reads.
                Dim SQLPeriodos As New SqlClient.SqlCommand("Select * from " & TablaPerfiles & " where empresa=@EMPRESA and año=@AÑO" &
                " and mes=@MES" &
                " and dia=@DIA order by hora, epoca desc", Datos.db)
                SQLPeriodos.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
                SQLPeriodos.Parameters.Add("@AÑO", SqlDbType.Int).Value = Fechas.Rows(indiceFechas).Item("año")
                SQLPeriodos.Parameters.Add("@MES", SqlDbType.Int).Value = Fechas.Rows(indiceFechas).Item("mes")
                SQLPeriodos.Parameters.Add("@DIA", SqlDbType.Int).Value = Fechas.Rows(indiceFechas).Item("dia")

                Dim adapperiod As New SqlDataAdapter(SQLPeriodos)
                Periodos = New DataTable
                adapperiod.Fill(Periodos)
                If Periodos.Rows.Count <> 0 Then
                    Dim indicePeriodos As Integer
                    For indicePeriodos = 0 To Periodos.Rows.Count - 1
                        Dim hora As Integer
                        Dim filahora As Integer = 2
                        ' Same hour mapping as in PerfilarLecturaGuardando: only PerfilesREE rows
                        ' on the last Sunday of October are shifted to Hora + 1 - Epoca.
                        If TablaPerfiles = "PerfilesREEIniciales" Then
                            hora = Periodos.Rows(indicePeriodos).Item("Hora")
                        Else
                            Dim fechacambiohora As New Date(Periodos.Rows(indicePeriodos).Item("Año"), Periodos.Rows(indicePeriodos).Item("Mes"), Periodos.Rows(indicePeriodos).Item("Dia"))
                            If fechacambiohora.Month = 10 AndAlso fechacambiohora.Day > 24 AndAlso fechacambiohora.DayOfWeek = DayOfWeek.Sunday Then
                                hora = Periodos.Rows(indicePeriodos).Item("Hora") + 1 - Periodos.Rows(indicePeriodos).Item("Epoca")
                            Else
                                hora = Periodos.Rows(indicePeriodos).Item("Hora")
                            End If
                        End If
                        ' The hour picks the column: hour 3 reads Hora3, and if that holds 2 the
                        ' coefficient is added to element 2. A period outside 0 to 6 raises an
                        ' index error that the handler reports and skips, so that hour is left out
                        ' of every sum.
                        filahora = Fechas.Rows(indiceFechas).Item("Hora" & hora)
                        VectorAcumuladoCoeficientes(filahora) = IIf(VectorAcumuladoCoeficientes(filahora) Is Nothing, 0, VectorAcumuladoCoeficientes(filahora)) + IIf(Periodos.Rows(indicePeriodos).Item(w_Tipo_Coeficiente) Is Nothing, 0, Periodos.Rows(indicePeriodos).Item(w_Tipo_Coeficiente))
                    Next
                Else
                    ' One day without profile rows discards all sums; the caller reports this as
                    ' no coefficients between the dates.
                    Return Nothing
                End If
            Next
        End If

        Fechas = Nothing
        Periodos = Nothing

        Return VectorAcumuladoCoeficientes

Err_Perfilar_Coeficientes:

        MessageBox.Show(Err.Description, "Error al obtener perfiles - Welnerio")
        Resume Next

    End Function
    ''' <summary>
    ''' Stores one day's hourly active values in PerfiladoFacturasIndividualAjusteCapGas, keyed by
    ''' company, invoice, client, year, month, day and type LE. It loads the row for that key, or
    ''' adds one if none exists, and writes it back through the commands SqlCommandBuilder generates
    ''' from the SELECT. The update path needs the table to expose a primary key or unique column.
    ''' The reactive array is not stored.
    ''' </summary>
    Private Sub GuardarPerfilado(ByVal Cliente As Long, ByVal Agregacion As String, ByVal Factura As String, ByVal Tarifa As Integer, ByVal NombreTarifa As String, ByVal w_Registro_A As Double(), ByVal w_Registro_R As Double(),
                                 ByVal w_Fecha_Ini As Date, ByVal w_Fecha_Fin As Date, ByVal w_Año As Integer, ByVal w_Mes As Integer, ByVal w_Dia As Integer,
                                 ByVal peaje As Boolean, UP As String)

        On Error GoTo Err_Guardar_Perfilado

        Dim i As Integer
        Dim Tablas As String = "PerfiladoFacturasIndividualAjusteCapGas"

        Dim SqlCadenaPerfilados As New SqlCommand
        SqlCadenaPerfilados.Connection = Datos.db
        SqlCadenaPerfilados.CommandText = "select * from " & Tablas & " where Empresa=@EMPRESA" &
                    " and Factura=@FACTURA" &
                    " and Cliente=@CLIENTE" &
                    " and Año=@AÑO" &
                    " and Mes=@MES" &
                    " and Dia=@DIA" &
                    " and TipoFactura='LE' "
        SqlCadenaPerfilados.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
        SqlCadenaPerfilados.Parameters.Add("@FACTURA", SqlDbType.NVarChar).Value = If(Factura, "")
        SqlCadenaPerfilados.Parameters.Add("@CLIENTE", SqlDbType.Int).Value = Cliente
        SqlCadenaPerfilados.Parameters.Add("@AÑO", SqlDbType.Int).Value = w_Año
        SqlCadenaPerfilados.Parameters.Add("@MES", SqlDbType.Int).Value = w_Mes
        SqlCadenaPerfilados.Parameters.Add("@DIA", SqlDbType.Int).Value = w_Dia

        Dim Adap As New SqlClient.SqlDataAdapter(SqlCadenaPerfilados)
        Dim AdapC As New SqlClient.SqlCommandBuilder(Adap)

        Dim TablaPerfilados As New DataTable
        Adap.Fill(TablaPerfilados)
        ' When several rows share the key, only the first one is changed below.
        If TablaPerfilados.Rows.Count = 0 Then ' Si no estaba ya guardado ese perfil
            Dim NewRow As DataRow
            NewRow = TablaPerfilados.NewRow
            NewRow.Item("Empresa") = Datos.CodigoEmpresa
            NewRow.Item("Cliente") = Cliente
            NewRow.Item("Factura") = Factura
            NewRow.Item("Año") = w_Año
            NewRow.Item("Mes") = w_Mes
            NewRow.Item("Dia") = w_Dia
            NewRow.Item("TipoFactura") = "LE"
            TablaPerfilados.Rows.Add(NewRow)
        End If
        ' The caller's arrays give UBound 25, so columns ConsumoH1 to ConsumoH25 are written. Each
        ' column is zeroed before the add, so rerunning a day replaces its values instead of
        ' adding to them.
        For i = 1 To UBound(w_Registro_A)
            With TablaPerfilados
                .Rows(0).Item("ConsumoH" & i) = 0
                .Rows(0).Item("ConsumoH" & i) += w_Registro_A(i)
            End With
        Next
        Adap.Update(TablaPerfilados)

        Exit Sub

Err_Guardar_Perfilado:

        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' One reading prepared for profiling. The constructor fills every field except AgregacionREE,
    ''' which ReCalcularAgregacion sets, and NivelTension and DH, which nothing in this module
    ''' assigns.
    ''' </summary>
    Public Class Lectura2021
        Friend AñoLec As Integer
        Friend BimLec As Integer
        Friend NumeroFactura As String
        Friend FechaFactura As Date
        Friend DesdeFecha As Date
        Friend HastaFecha As Date
        Friend TipoFactura As String
        Friend CodigoCliente As Integer
        Friend NombreCliente As String
        Friend Agregacion As String
        Friend AgregacionREE As String
        Friend CodTarifa As Integer
        Friend NombreTarifa As String
        Friend UP As String
        Friend DH As Integer
        Friend CodCalendario As Integer
        Friend NombreCalendario As String
        Friend ConsumoActivaP1 As Integer
        Friend ConsumoActivaP2 As Integer
        Friend ConsumoActivaP3 As Integer
        Friend ConsumoActivaP4 As Integer
        Friend ConsumoActivaP5 As Integer
        Friend ConsumoActivaP6 As Integer
        Friend ConsumoReactivaP1 As Integer
        Friend ConsumoReactivaP2 As Integer
        Friend ConsumoReactivaP3 As Integer
        Friend ConsumoReactivaP4 As Integer
        Friend ConsumoReactivaP5 As Integer
        Friend ConsumoReactivaP6 As Integer
        Friend Distribuidora As Integer
        Friend Potencia As Double
        Friend NivelTension As Integer
        ''' <summary>
        ''' Loads one client's reading for a year and period. When several readings match, the first
        ''' row, the one with the latest FECHALECTURA, is used. When none match, Rows(0) throws and
        ''' the exception reaches the caller, because this constructor has no handler. AutoConsumo
        ''' decides whether self-consumption surplus adjusts the period totals.
        ''' </summary>
        Public Sub New(cliente As Integer, Año As Integer, periodo As Integer, AutoConsumo As Boolean)
            ' TOTCONSUMOPn adds the two active columns, with nulls as zero.
            ' EXCEDENTESAUTOCONSUMOPn is zero when the outgoing reading is zero or null, and
            ' otherwise that reading minus EXCEDENTEPn. Meses, the number of months per billing
            ' period, defaults to 1.
            Dim SQLLecturas As String = "SELECT A.EMPRESA, A.CODABONADO,  " &
" A.NOMBREABONADO, A.PERIODOFACTURACION, isnull(per.Meses,1) as Meses, " & vbTab &
"L.FechaLecturaAnt, L.FechaLectura, L.AñoLectura, L.BimLectura, L.FECHALECTURA AS Fecha, " & vbTab &
"P.CODIGO AS Tarifa, P.tEXTO AS NombreTarifa, A.ACFACTURA as Periodos, " & vbTab &
"ISNULL(L.P1ACTIVACONSUMO,0)+ISNULL(L.P1ACTIVA,0) AS TOTCONSUMOP1, " & vbTab &
"ISNULL(L.P2ACTIVACONSUMO,0)+ISNULL(L.P2ACTIVA,0) AS TOTCONSUMOP2, " & vbTab &
"ISNULL(L.P3ACTIVACONSUMO,0)+ISNULL(L.P3ACTIVA,0) AS TOTCONSUMOP3, " & vbTab &
"ISNULL(L.P4ACTIVACONSUMO,0)+ISNULL(L.P4ACTIVA,0) AS TOTCONSUMOP4, " & vbTab &
"ISNULL(L.P5ACTIVACONSUMO,0)+ISNULL(L.P5ACTIVA,0) AS TOTCONSUMOP5, " & vbTab &
"ISNULL(L.P6ACTIVACONSUMO,0)+ISNULL(L.P6ACTIVA,0) AS TOTCONSUMOP6, " & vbTab &
"CASE ISNULL(L.P1SALIDACONSUMO,0) WHEN 0 THEN 0 ELSE ISNULL(L.P1SALIDACONSUMO,0)-ISNULL(L.EXCEDENTEP1,0) END AS EXCEDENTESAUTOCONSUMOP1, " & vbTab &
"CASE ISNULL(L.P2SALIDACONSUMO,0) WHEN 0 THEN 0 ELSE ISNULL(L.P2SALIDACONSUMO,0)-ISNULL(L.EXCEDENTEP2,0) END AS EXCEDENTESAUTOCONSUMOP2, " & vbTab &
"CASE ISNULL(L.P3SALIDACONSUMO,0) WHEN 0 THEN 0 ELSE ISNULL(L.P3SALIDACONSUMO,0)-ISNULL(L.EXCEDENTEP3,0) END AS EXCEDENTESAUTOCONSUMOP3, " & vbTab &
"CASE ISNULL(L.P4SALIDACONSUMO,0) WHEN 0 THEN 0 ELSE ISNULL(L.P4SALIDACONSUMO,0)-ISNULL(L.EXCEDENTEP4,0) END AS EXCEDENTESAUTOCONSUMOP4, " & vbTab &
"CASE ISNULL(L.P5SALIDACONSUMO,0) WHEN 0 THEN 0 ELSE ISNULL(L.P5SALIDACONSUMO,0)-ISNULL(L.EXCEDENTEP5,0) END AS EXCEDENTESAUTOCONSUMOP5, " & vbTab &
"CASE ISNULL(L.P6SALIDACONSUMO,0) WHEN 0 THEN 0 ELSE ISNULL(L.P6SALIDACONSUMO,0)-ISNULL(L.EXCEDENTEP6,0) END AS EXCEDENTESAUTOCONSUMOP6,   " &
" ISNULL(L.VALORENERGIAACTIVAP1,0) AS VALORENERGIAACTIVAP1,  " &
" ISNULL(L.VALORENERGIAACTIVAP2,0) AS VALORENERGIAACTIVAP2,  " &
" ISNULL(L.VALORENERGIAACTIVAP3,0) AS VALORENERGIAACTIVAP3,  " &
" ISNULL(L.VALORENERGIAACTIVAP4,0) AS VALORENERGIAACTIVAP4,  " &
" ISNULL(L.VALORENERGIAACTIVAP5,0) AS VALORENERGIAACTIVAP5,  " &
" ISNULL(L.VALORENERGIAACTIVAP6,0) AS VALORENERGIAACTIVAP6," & vbTab &
"U.CALENDARIO, A.UNIDADPROGRAMACION, C.DESCRIPCION AS NOMBRECALENDARIO,   " &
" A.EMPPEAJE AS DISTRIBUIDORA, A.PCKW_AB as Potencia, A.UnidadProgramacion as UP " &
" FROM LECTURAS L       INNER JOIN ABONADOS A " & vbTab & vbTab &
"ON L.EMPRESA=A.EMPRESA " & vbTab & vbTab &
"AND L.CODABONADO=a.CODABONADO  LEFT JOIN POOLUP U " & vbTab & vbTab &
"ON A.EMPRESA=U.EMPRESA " & vbTab & vbTab &
"AND A.UNIDADPROGRAMACION=U.CODIGO  left join tipo_calendario c        on u.empresa=c.empresa        and u.calendario=c.tipo_calendario  left join tarifaspeajes p        on a.empresa=p.empresa        and a.tarifapeaje=p.codigo     left join Periodos per        on a.empresa=per.empresa        and a.periodofacturacion=per.tipo  WHERE L.EMPRESA=@EMPRESA " & vbTab &
"    AND L.AÑOLECTURA=@AÑO " & vbTab &
"    AND L.BIMLECTURA=@MES        AND L.CODABONADO=@ABONADO  ORDER BY L.FECHALECTURA DESC"
            Dim command As New SqlClient.SqlCommand(SQLLecturas, Datos.db)
            command.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            command.Parameters.Add("@ABONADO", SqlDbType.Int).Value = cliente
            command.Parameters.Add("@AÑO", SqlDbType.Int).Value = Año
            command.Parameters.Add("@MES", SqlDbType.Int).Value = periodo
            ' A timeout of 0 lets the query run without a time limit.
            command.CommandTimeout = 0
            Dim adapter As New SqlClient.SqlDataAdapter(command)
            Dim tabla As New DataTable
            adapter.Fill(tabla)
            ' Example: client 15 with reading period 3 of year Y gives LEC-15-Y-3;
            ' GuardarPerfilado saves under this value as the Factura key.
            NumeroFactura = "LEC-" & tabla.Rows(0).Item("CodAbonado") & "-" & tabla.Rows(0).Item("AñoLectura").ToString & "-" & tabla.Rows(0).Item("BimLectura").ToString
            ' The previous period is one less. When that gives 0, it is the previous year's last
            ' period: 6 when each period spans 2 months, 12 otherwise. Example: period 1 with
            ' Meses 2 gives period 6 of the year before.
            Dim añoant As Integer = Año
            Dim bimant As Integer = periodo - 1
            If bimant = 0 Then
                añoant -= 1
                If tabla.Rows(0).Item("Meses") = 2 Then
                    bimant = 6
                Else
                    bimant = 12
                End If
            End If
            Dim command2 As New SqlClient.SqlCommand("SELECT FECHALECTURA FROM LECTURAS WHERE EMPRESA=@EMPRESA AND CODABONADO=@ABONADO AND AÑOLECTURA=@AÑOANT AND BIMLECTURA=@BIMANT", Datos.db)
            command2.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
            command2.Parameters.Add("@ABONADO", SqlDbType.Int).Value = cliente
            command2.Parameters.Add("@AÑOANT", SqlDbType.Int).Value = añoant
            command2.Parameters.Add("@BIMANT", SqlDbType.Int).Value = bimant
            Dim adapter2 As New SqlClient.SqlDataAdapter(command2)
            Dim tabla2 As New DataTable
            adapter2.Fill(tabla2)

            ' A null date comes back as a second sentinel, so it can be told apart from the
            ' default set on FlagFECHAINI below.
            Dim SqlString As String = "SELECT isnull(FECHALECTURA,'01/01/1902') as FECHAINI FROM [LECTURAS INICIALES] WHERE EMPRESA=@EMPRESA AND " &
"CODABONADO=@ABONADO"

            Dim command3 As New SqlClient.SqlCommand(SqlString, Datos.db)
            command3.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
            command3.Parameters.Add("@ABONADO", SqlDbType.Int).Value = cliente
            ' Start-date precedence: first the previous period's reading date, when exactly one
            ' such row exists and it is not null; next the client's initial reading date; and when
            ' neither is found, the current reading's FechaLecturaAnt. ExecuteScalar returns
            ' Nothing for no row, which keeps this default.
            Dim FlagFECHAINI As Date = "01/01/1901"
            If tabla2.Rows.Count = 1 Then
                If Not tabla2.Rows(0).Item("FechaLectura") Is DBNull.Value Then
                    FlagFECHAINI = Date.Parse(tabla2.Rows(0).Item("FechaLectura"))
                Else
                    If Datos.db.State <> ConnectionState.Open Then Datos.db.Open()
                    FlagFECHAINI = If(command3.ExecuteScalar, FlagFECHAINI)
                End If
            Else
                If Datos.db.State <> ConnectionState.Open Then Datos.db.Open()
                FlagFECHAINI = If(command3.ExecuteScalar, FlagFECHAINI)
            End If

            If FlagFECHAINI <> "01/01/1901" AndAlso FlagFECHAINI <> "01/01/1902" Then
                DesdeFecha = FlagFECHAINI
            Else
                DesdeFecha = Format(tabla.Rows(0).Item("FechaLEcturaAnt"), "dd/MM/yyyy")
            End If
            HastaFecha = Format(Date.Parse(tabla.Rows(0).Item("FechaLectura")), "dd/MM/yyyy")
            FechaFactura = Format(tabla.Rows(0).Item("Fecha"), "dd/MM/yyy")
            CodigoCliente = tabla.Rows(0).Item("CodAbonado").ToString
            AñoLec = Año
            BimLec = periodo
            NombreCliente = tabla.Rows(0).Item("NombreAbonado").ToString
            CodTarifa = tabla.Rows(0).Item("Tarifa").ToString
            NombreTarifa = tabla.Rows(0).Item("NombreTarifa").ToString
            ' A client with no programming unit or calendar falls back to calendar 1.
            If tabla.Rows(0).Item("Calendario") Is DBNull.Value OrElse tabla.Rows(0).Item("Calendario").ToString = "" Then
                CodCalendario = 1
            Else
                CodCalendario = tabla.Rows(0).Item("Calendario").ToString
            End If
            NombreCalendario = tabla.Rows(0).Item("NombreCalendario").ToString
            If Not tabla.Rows(0).Item("Potencia") Is DBNull.Value Then
                Potencia = tabla.Rows(0).Item("potencia").ToString
            Else
                Potencia = 0
            End If
            ' -1 marks a missing distributor; PerfilarLectura2021 filters its date criteria by
            ' this value.
            If Not tabla.Rows(0).Item("Distribuidora") Is DBNull.Value Then
                Distribuidora = tabla.Rows(0).Item("Distribuidora")
            Else
                Distribuidora = -1
            End If
            UP = tabla.Rows(0).Item("UP").ToString

            Agregacion = ObtenerAgregacionPassPool2021(CodigoCliente)
            ' The company setting CONSUMOREDTERMINOENERGIA chooses the totals. A value of 0
            ' subtracts the surplus from each total; so does a missing company row, because
            ' Nothing converts to False. Any nonzero value replaces each total with
            ' VALORENERGIAACTIVAPn. The change is made in the loaded row, so the assignments below
            ' pick it up.
            If AutoConsumo = True Then
                Dim flagparametro As Boolean = False
                Dim parametro As New SqlClient.SqlCommand("SELECT ISNULL(CONSUMOREDTERMINOENERGIA,0) AS VALOR FROM EMPRESA WHERE CODIGOEMPRESA=@EMPRESA", Datos.db)
                parametro.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
                ' ExecuteScalar needs an open connection, which the branch above may not have opened.
                If Datos.db.State <> ConnectionState.Open Then Datos.db.Open()
                flagparametro = parametro.ExecuteScalar
                If flagparametro = False Then
                    'CAMBIO 1/09/2015 resto autoconsumo al energia
                    tabla.Rows(0).Item("TOTCONSUMOp1") = tabla.Rows(0).Item("TOTCONSUMOp1") - tabla.Rows(0).Item("EXCEDENTESAUTOCONSUMOP1")
                    tabla.Rows(0).Item("TOTCONSUMOp2") = tabla.Rows(0).Item("TOTCONSUMOp2") - tabla.Rows(0).Item("EXCEDENTESAUTOCONSUMOP2")
                    tabla.Rows(0).Item("TOTCONSUMOp3") = tabla.Rows(0).Item("TOTCONSUMOp3") - tabla.Rows(0).Item("EXCEDENTESAUTOCONSUMOP3")
                    tabla.Rows(0).Item("TOTCONSUMOp4") = tabla.Rows(0).Item("TOTCONSUMOp4") - tabla.Rows(0).Item("EXCEDENTESAUTOCONSUMOP4")
                    tabla.Rows(0).Item("TOTCONSUMOp5") = tabla.Rows(0).Item("TOTCONSUMOp5") - tabla.Rows(0).Item("EXCEDENTESAUTOCONSUMOP5")
                    tabla.Rows(0).Item("TOTCONSUMOp6") = tabla.Rows(0).Item("TOTCONSUMOp6") - tabla.Rows(0).Item("EXCEDENTESAUTOCONSUMOP6")
                Else
                    tabla.Rows(0).Item("TOTCONSUMOp1") = tabla.Rows(0).Item("VALORENERGIAACTIVAP1")
                    tabla.Rows(0).Item("TOTCONSUMOp2") = tabla.Rows(0).Item("VALORENERGIAACTIVAP2")
                    tabla.Rows(0).Item("TOTCONSUMOp3") = tabla.Rows(0).Item("VALORENERGIAACTIVAP3")
                    tabla.Rows(0).Item("TOTCONSUMOp4") = tabla.Rows(0).Item("VALORENERGIAACTIVAP4")
                    tabla.Rows(0).Item("TOTCONSUMOp5") = tabla.Rows(0).Item("VALORENERGIAACTIVAP5")
                    tabla.Rows(0).Item("TOTCONSUMOp6") = tabla.Rows(0).Item("VALORENERGIAACTIVAP6")
                End If
            End If
            ' Totals are stored as Integer through their string form; PerfilarLectura2021 uses
            ' them as the six active period totals.
            ConsumoActivaP1 = tabla.Rows(0).Item("TOTCONSUMOp1").ToString
            ConsumoActivaP2 = tabla.Rows(0).Item("TOTCONSUMOp2").ToString
            ConsumoActivaP3 = tabla.Rows(0).Item("TOTCONSUMOp3").ToString
            ConsumoActivaP4 = tabla.Rows(0).Item("TOTCONSUMOp4").ToString
            ConsumoActivaP5 = tabla.Rows(0).Item("TOTCONSUMOp5").ToString
            ConsumoActivaP6 = tabla.Rows(0).Item("TOTCONSUMOp6").ToString
            ' Reactive totals are always zero for readings built here.
            ConsumoReactivaP1 = 0
            ConsumoReactivaP2 = 0
            ConsumoReactivaP3 = 0
            ConsumoReactivaP4 = 0
            ConsumoReactivaP5 = 0
            ConsumoReactivaP6 = 0

            TipoFactura = "LE"
        End Sub
        ''' <summary>
        ''' Builds the aggregation code from fixed parts and the client's tariff name: NIF 0000, the
        ''' first own retailer code formatted to four digits (or 0000), distributor 0, level E0,
        ''' PActiva, Tension_Tarifa and calendar 05. The result is 17 characters when PActiva has
        ''' two.
        ''' </summary>
        Public Function ObtenerAgregacionPassPool2021(ByVal Cliente As Long) As String
            On Error GoTo Error_Asignacion_Pass

            Dim Agregacion As String = ""

            Dim SqlCadena_Abonado As New SqlClient.SqlCommand("Select a.emppeaje as Distribuidora, s.Escalon as Tension, a.pckw_ab as Potencia, t.texto as Tarifa from Abonados a left join tarifaspeajes t on a.empresa=t.empresa and a.tarifapeaje=t.codigo left join tensionsuministro s on a.empresa=s.empresa and a.tension=s.codigo where a.empresa=@empresa and a.codabonado=@cliente", Datos.db)
            SqlCadena_Abonado.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            SqlCadena_Abonado.Parameters.Add("@cliente", SqlDbType.Int).Value = Cliente
            Dim AdapAbonado As New SqlClient.SqlDataAdapter(SqlCadena_Abonado)
            Dim TablaAbonado As New DataTable
            AdapAbonado.Fill(TablaAbonado)

            Dim CodigoComercializadora_Fijo As String
            Dim w_Distribuidora As String = "0"
            Dim NIF As String = "0000"

            Dim TablaComer As New DataTable
            Dim SqlCadenaComer As New SqlClient.SqlCommand("SELECT CODIGO FROM COMERCIALIZADORAS WHERE EMPRESA=@EMPRESA AND PROPIA='S' ORDER BY CODIGO ASC", Datos.db)
            SqlCadenaComer.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
            Dim Adap As New SqlClient.SqlDataAdapter(SqlCadenaComer)
            Adap.Fill(TablaComer)
            If TablaComer.Rows.Count <> 0 Then
                CodigoComercializadora_Fijo = Format(TablaComer.Rows(0).Item("CODIGO"), "0000")
            Else
                CodigoComercializadora_Fijo = "0000"
            End If
            TablaComer = Nothing
            Adap = Nothing
            SqlCadenaComer = Nothing

            Dim Nivel_Tension As String
            Dim Tension_Tarifa As String
            Dim CodCalendario As String
            Dim PActiva As String
            Nivel_Tension = "E0"
            Dim w_Nivel_Concordancia As Integer = 2

            Dim Potencia As Double
            If Not TablaAbonado.Rows(0).Item("Potencia") Is DBNull.Value Then
                Potencia = Format(Math.Abs(TablaAbonado.Rows(0).Item("Potencia")), "###,###.000")
            End If
            PActiva = "20TD"
            Tension_Tarifa = "E3"
            CodCalendario = "05"
            Dim Tarifasss As String = ""
            If Not TablaAbonado.Rows(0).Item("Tarifa") Is DBNull.Value Then
                Tarifasss = TablaAbonado.Rows(0).Item("Tarifa")
            End If
            ' Normalising removes dots, spaces and every letter N, so 3.0TD becomes 30TD before
            ' the match.
            Tarifasss = Replace(Tarifasss, ".", "")
            Tarifasss = Replace(Tarifasss, " ", "")
            Tarifasss = Replace(Tarifasss, "N", "")
            Tarifasss = Trim(Tarifasss)
            ' Example: tariff 3.0TD with retailer code 7 gives 0000, 0007, 0, E0, 30, E6, 05, that
            ' is 000000070E030E605, whose characters 12-13 are 30 and 14-15 are E6. A name that
            ' matches no Case keeps PActiva 20TD and Tension_Tarifa E3. That makes the code two
            ' characters longer and shifts the fields after it.
            Select Case UCase(Tarifasss)
                Case "20A"
                    PActiva = "2A"
                    Tension_Tarifa = "E1"
                Case "20DHA", "20ADH"
                    PActiva = "2A"
                    Tension_Tarifa = "E2"
                Case "21A"
                    PActiva = "21"
                    Tension_Tarifa = "E1"
                Case "21DHA", "21ADH"
                    PActiva = "21"
                    Tension_Tarifa = "E2"
                Case "20DHS", "20HDS"
                    PActiva = "2A"
                    Tension_Tarifa = "E3"
                Case "21DHS", "21HDS"
                    PActiva = "21"
                    Tension_Tarifa = "E3"
                Case "30A", "N30A"
                    PActiva = "30"
                    Tension_Tarifa = "E3"
                Case "31A", "31", "N31A"
                    PActiva = "31"
                    Tension_Tarifa = "E3"
                Case "61", "62", "63", "61A", "62A", "63A"
                    PActiva = UCase(Tarifasss).Replace("A", "").Replace(".", "").Replace(" ", "")
                    Tension_Tarifa = "G0"
                Case "20TD"
                    Tension_Tarifa = "E3"
                    PActiva = Tarifasss.Substring(0, 2)
                Case "30TD", "61TD", "62TD", "63TD", "64TD"
                    Tension_Tarifa = "E6"
                    PActiva = Tarifasss.Substring(0, 2)
                Case "30TDVE", "60TDVE"
                    Tension_Tarifa = "VE"
                    PActiva = Tarifasss.Substring(0, 2)
            End Select
            Agregacion = NIF & CodigoComercializadora_Fijo & w_Distribuidora & Nivel_Tension & PActiva & Tension_Tarifa & CodCalendario

            ObtenerAgregacionPassPool2021 = Agregacion
            Agregacion = ObtenerAgregacionPassPool2021

            Exit Function

Error_Asignacion_Pass:
            MessageBox.Show(Err.Description, "Welnerio")
            Resume Next
        End Function
        ''' <summary>
        ''' Builds the same layout for the REE side. The distributor code forms the first four
        ''' characters, the level comes from NivelTension, and the calendar depends on tariff and
        ''' power. A Distribuidora of -1 formats as -0001, five characters.
        ''' </summary>
        Private Function ObtenerAgregacionREE(ByVal EmpDistribuidora As Integer, ByVal NivelTension As Integer, ByVal NombreTarifa As String, ByVal Potencia As Double) As String
            On Error GoTo Error_Asignacion_REE

            Dim Agregacion As String = ""

            Dim CodigoComercializadora_Fijo As String
            Dim NIF As String
            Dim Tarifasss As String = ""
            Dim w_Distribuidora As String = "0"

            NIF = Format(Integer.Parse(CStr(EmpDistribuidora)), "0000")
            Dim Tablawrk As New DataTable

            Dim SqlCadenaComer As New SqlClient.SqlCommand("SELECT CODIGO FROM COMERCIALIZADORAS WHERE EMPRESA=@EMPRESA AND PROPIA='S' ORDER BY CODIGO ASC", Datos.db)
            SqlCadenaComer.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
            Dim Adap As New SqlClient.SqlDataAdapter(SqlCadenaComer)
            Adap.Fill(Tablawrk)

            If Tablawrk.Rows.Count <> 0 Then
                CodigoComercializadora_Fijo = Format(Tablawrk.Rows(0).Item("CODIGO"), "0000")
            Else
                CodigoComercializadora_Fijo = "0000"
            End If

            Tablawrk = Nothing
            Adap = Nothing
            SqlCadenaComer = Nothing

            Dim Nivel_Tension As String
            Dim Tension_Tarifa As String
            Dim CodCalendario As String
            Dim PActiva As String
            Dim w_Nivel_Concordancia As Integer = 2
            Nivel_Tension = "E0"
            w_Nivel_Concordancia = NivelTension

            Dim w_Potencia_Leida As Double
            ' Level 9 maps to E1, 8 and 10 map to E2, and every other value, including 0, maps to
            ' E0.
            Select Case w_Nivel_Concordancia
                Case 1 To 7
                    Nivel_Tension = "E0"
                Case 11 To 17
                    Nivel_Tension = "E0"
                Case 9
                    Nivel_Tension = "E1"
                Case 8, 10
                    Nivel_Tension = "E2"
                Case Else
                    Nivel_Tension = "E0"
            End Select

            w_Potencia_Leida = Format(Potencia, "###,##0.000")

            PActiva = "2A"
            Tension_Tarifa = "E1"
            CodCalendario = "05"
            Tarifasss = NombreTarifa
            Tarifasss = Replace(Tarifasss, ".", "")
            Tarifasss = Replace(Tarifasss, " ", "")
            Tarifasss = Replace(Tarifasss, "N", "")
            Tarifasss = Trim(Tarifasss)
            ' For 3.0A and 3.1A, power above 50 gives calendar 03 and otherwise 04. For the 6.x
            ' tariffs the limit is 10000, with 01 at or above it and 02 below. Example: 3.0A with
            ' power 55 gives 30, E3 and 03. Unmatched names keep 2A, E1 and 05.
            Select Case UCase(Tarifasss)
                Case "20A"
                    PActiva = "2A"
                    Tension_Tarifa = "E1"
                    CodCalendario = "05"
                Case "20DHA", "20ADH"
                    PActiva = "2A"
                    Tension_Tarifa = "E2"
                    CodCalendario = "05"
                Case "21A"
                    PActiva = "21"
                    Tension_Tarifa = "E1"
                    CodCalendario = "05"
                Case "21DHA", "21ADH"
                    PActiva = "21"
                    Tension_Tarifa = "E2"
                    CodCalendario = "05"
                Case "20DHS", "20HDS"
                    PActiva = "2A"
                    Tension_Tarifa = "E3"
                    CodCalendario = "05"
                Case "21DHS", "21HDS"
                    PActiva = "21"
                    Tension_Tarifa = "E3"
                    CodCalendario = "05"
                Case "30A", "N30A"
                    PActiva = "30"
                    Tension_Tarifa = "E3"
                    If w_Potencia_Leida > 50 Then
                        CodCalendario = "03"
                    Else
                        CodCalendario = "04"
                    End If
                Case "31A", "31", "N31A"
                    PActiva = "31"
                    Tension_Tarifa = "E3"
                    If w_Potencia_Leida > 50 Then
                        CodCalendario = "03"
                    Else
                        CodCalendario = "04"
                    End If
                Case "61", "62", "63", "61A", "62A", "63A"
                    PActiva = UCase(Tarifasss).Replace("A", "").Replace(".", "").Replace(" ", "")
                    Tension_Tarifa = "G0"
                    If w_Potencia_Leida >= 10000 Then
                        CodCalendario = "01"
                    Else
                        CodCalendario = "02"
                    End If
            End Select
            Agregacion = NIF & CodigoComercializadora_Fijo & w_Distribuidora & Nivel_Tension & PActiva & Tension_Tarifa & CodCalendario

            ObtenerAgregacionREE = Agregacion
            Agregacion = ObtenerAgregacionREE

            Exit Function

Error_Asignacion_REE:
            MessageBox.Show(Err.Description, "Welnerio")
            Resume Next
        End Function
        ''' <summary>
        ''' Recomputes AgregacionREE from the current Distribuidora, NivelTension, NombreTarifa and
        ''' Potencia, so those fields must be set first.
        ''' </summary>
        Public Sub ReCalcularAgregacion()
            Try
                AgregacionREE = Me.ObtenerAgregacionREE(Me.Distribuidora, Me.NivelTension, Me.NombreTarifa, Me.Potencia)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Welnerio")
            End Try
        End Sub
    End Class
    ''' <summary>
    ''' Profiles a loaded reading. It trims the date range by distributor rules, passes the six
    ''' active totals with zero reactive totals and Peaje True, and shows any message that comes
    ''' back.
    ''' </summary>
    Public Sub PerfilarLectura2021(ByVal RegistroLectura As Lectura2021)
        Dim w_PerfilarA0 As Long
        Dim w_PerfilarA1 As Long
        Dim w_PerfilarA2 As Long
        Dim w_PerfilarA3 As Long
        Dim w_PerfilarA4 As Long
        Dim w_PerfilarA5 As Long
        Dim w_PerfilarR0 As Long
        Dim w_PerfilarR1 As Long
        Dim w_PerfilarR2 As Long
        Dim w_PerfilarR3 As Long
        Dim w_PerfilarR4 As Long
        Dim w_PerfilarR5 As Long
        Dim w_cliente As Long
        Dim w_Agregacion As String
        Dim w_Nombre_Tarifa As String
        Dim w_Coef As String
        Dim w_desdefecha As Date = RegistroLectura.DesdeFecha
        Dim w_hastafecha As Date = RegistroLectura.HastaFecha
        Dim SqlFindistri As New SqlClient.SqlCommand("SELECT * FROM DISTRIBUIDORASCRITERIOSFECHAS WHERE EMPRESA=@EMPRESA ", Datos.db)
        SqlFindistri.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
        Dim AdapdistrI As New SqlClient.SqlDataAdapter(SqlFindistri)
        Dim distribI As New DataTable
        AdapdistrI.Fill(distribI)
        ' All criteria rows for the company are loaded, then filtered in memory by the reading's
        ' distributor.
        Dim vistaI As New DataView(distribI)
        vistaI.RowFilter = "DISTRIBUIDORA=" & RegistroLectura.Distribuidora & " "
        Dim Registro As DataTable = vistaI.ToTable
        ' With exactly one row, FechaInicial N starts a day later and FechaFinal N ends a day
        ' earlier. With no rows or several, only the start moves a day later. Example: a reading
        ' from day 1 to day 31 with no criteria row is profiled from day 2 to day 31.
        If Registro.Rows.Count = 1 Then
            If Registro.Rows(0).Item("FechaInicial") = "N" Then
                w_desdefecha = w_desdefecha.AddDays(+1)
            End If
            If Registro.Rows(0).Item("FechaFinal") = "N" Then
                w_hastafecha = w_hastafecha.AddDays(-1)
            End If
        Else
            w_desdefecha = w_desdefecha.AddDays(+1)
        End If
        w_PerfilarA0 = 0
        w_PerfilarA1 = 0
        w_PerfilarA2 = 0
        w_PerfilarA3 = 0
        w_PerfilarA4 = 0
        w_PerfilarA5 = 0
        w_PerfilarR0 = 0
        w_PerfilarR1 = 0
        w_PerfilarR2 = 0
        w_PerfilarR3 = 0
        w_PerfilarR4 = 0
        w_PerfilarR5 = 0
        w_cliente = RegistroLectura.CodigoCliente
        w_Agregacion = RegistroLectura.Agregacion
        w_Coef = RegistroLectura.CodTarifa
        w_Nombre_Tarifa = RegistroLectura.NombreTarifa
        Dim w_Potencia_Contratada As Integer = 0
        ' Period n's total goes to w_PerfilarA(n-1), which fills the w_Activa(n) parameter.
        w_PerfilarA0 = Integer.Parse(RegistroLectura.ConsumoActivaP1)
        w_PerfilarA1 = Integer.Parse(RegistroLectura.ConsumoActivaP2)
        w_PerfilarA2 = Integer.Parse(RegistroLectura.ConsumoActivaP3)
        w_PerfilarA3 = Integer.Parse(RegistroLectura.ConsumoActivaP4)
        w_PerfilarA4 = Integer.Parse(RegistroLectura.ConsumoActivaP5)
        w_PerfilarA5 = Integer.Parse(RegistroLectura.ConsumoActivaP6)

        Dim Err_Perfilando_Lectura As String = ""

        Err_Perfilando_Lectura = PerfilarLecturaGuardando(w_cliente, w_Agregacion,
            w_PerfilarA0, w_PerfilarA1, w_PerfilarA2, w_PerfilarA3, w_PerfilarA4, w_PerfilarA5,
            w_PerfilarR0, w_PerfilarR1, w_PerfilarR2, w_PerfilarR3, w_PerfilarR4, w_PerfilarR5, RegistroLectura.CodTarifa,
            w_desdefecha, w_hastafecha, RegistroLectura.NombreTarifa, RegistroLectura.NumeroFactura,
            RegistroLectura.CodCalendario, True, RegistroLectura.UP)
        If Err_Perfilando_Lectura <> "" Then
            MessageBox.Show(Err_Perfilando_Lectura, "Welnerio")
        End If
    End Sub
End Module
